' Models a girder for quantity calculation and works out its formwork and surface areas. The
' constructor takes the axis length from the 2D line graphics, then sorts the solid's faces by
' their normals into mould, brush, end, lowest and side groups, adding up an area for each.
' ConstructQFGGirderLocationGraphy separately builds a new straight axis whose two ends may be
' moved, based on crossing girders and pole areas found at each end. The TQD-related values keep
' their field defaults until InitTQD fills them, so that call must come before the properties are
' read.
Imports Func.BaseFunc
Imports Func.CptCommon
Imports CadLib
Imports CXSolidClass
Imports DatabaseServices.DwgEntity
Imports BIMBaseCS.Data
Imports BIMBaseNES.Geometries
Imports CxGeometryLib
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.PlanerLib.CurveDouble

Public Class QFGGirderCptInfo
    Inherits BaseGirderCptInfo
    Implements ITQDCptInfo

    ''' <summary>
    ''' Sum of the brush-face areas, filled by the constructor; end faces are added to BrushFaces
    ''' but their area goes only to DtArea, so this sum does not match the list.
    ''' </summary>
    Public BrushArea As Double
    ''' <summary>
    ''' Faces that count toward brush area, in solid face order; a single CptFace object can also
    ''' sit in MouldFaces, DTFaces or LowestFaces.
    ''' </summary>
    Public BrushFaces As List(Of CptFace)
    ''' <summary>
    ''' Created empty by the constructor; nothing in this class adds to it.
    ''' </summary>
    Public Curves As List(Of CptCurve)
    ''' <summary>
    ''' Sum of the areas of the end faces that the axis passes through, as collected into DTFaces.
    ''' </summary>
    Public DtArea As Double
    ''' <summary>
    ''' Downward-facing planar faces whose centre Z is lowest, ties within PRECISION included; the
    ''' classifier may replace this list with a new one rather than add to it.
    ''' </summary>
    Public LowestFaces As List(Of CptFace)
    ''' <summary>
    ''' Sum of the mould (formwork) face areas; end faces are in MouldFaces but excluded from this
    ''' sum.
    ''' </summary>
    Public MouldArea As Double
    ''' <summary>
    ''' Area of SideFace only, not a total over several faces.
    ''' </summary>
    Public SideArea As Double
    ''' <summary>
    ''' First end face met while scanning the solid; it stays Nothing when the axis crosses no end
    ''' face.
    ''' </summary>
    Public SideFace As CptFace
    Public IsCT As Boolean
    Public IsFL As Boolean
    ''' <summary>
    ''' Backing fields start at -1, False and an empty string, and keep those values until InitTQD
    ''' runs.
    ''' </summary>
    Private _tqd As Integer = -1
    Private _ksdj As Integer = -1
    Private _isMsx As Boolean = False
    Private _hntType As String = String.Empty

    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        BrushFaces = New List(Of CptFace)
        Curves = New List(Of CptCurve)
        LowestFaces = New List(Of CptFace)

        ' Length comes from the 2D line graphics, not from the solid, so it is set even when Solid
        ' is Nothing.
        Length = LineGraphics.CalcLen()
        ' The fields are passed ByRef, so the classifier fills them directly and can also swap in
        ' new list objects. isCt is left at False, so upward faces are not collected into TopFaces
        ' here.
        GetTempleteBrushLengthAndFace(MouldFaces, BrushFaces, DTFaces, TopFaces, LowestFaces, SideFace, SideArea, MouldArea, BrushArea, DtArea)
    End Sub

    Public ReadOnly Property TQD As Integer Implements ITQDCptInfo.TQD
        Get
            Return _tqd
        End Get
    End Property

    Public ReadOnly Property KSDJ As Integer Implements ITQDCptInfo.KSDJ
        Get
            Return _ksdj
        End Get
    End Property

    Public ReadOnly Property IsMsx As Boolean Implements ITQDCptInfo.IsMsx
        Get
            Return _isMsx
        End Get
    End Property

    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return _hntType
        End Get
    End Property

    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        ' GetTQD, from the base type, fills all four backing fields by reference; until this runs,
        ' the interface properties return their defaults.
        GetTQD(_tqd, _ksdj, _isMsx, _hntType)
    End Sub

    Protected Overrides Sub InitFloorInfo()
        ' Floor information for this girder comes only from its element elevation.
        GetElementElevation()
    End Sub

    ''' <summary>
    ''' Sorts every face of Solid into the ByRef lists and adds to the ByRef areas. Nothing is reset
    ''' first, so calling it twice on the same fields would count faces twice.
    ''' </summary>
    Private Sub GetTempleteBrushLengthAndFace(ByRef colTempliteFace As List(Of CptFace), ByRef colBrushFace As List(Of CptFace),
                                              ByRef dtFaces As List(Of CptFace), ByRef topestFaces As List(Of CptFace),
                                              ByRef lowestFaces As List(Of CptFace), ByRef sideFace As CptFace,
                                              ByRef sideArea As Double, ByRef templeteArea As Double, ByRef brushArea As Double,
                                              ByRef dtArea As Double, Optional isCt As Boolean = False)

        ' Without a solid, all lists stay as the caller passed them, the areas stay at zero and
        ' sideFace stays Nothing.
        If Solid Is Nothing Then Return
        Dim axisCurve = Curve.Curve
        Dim beg = axisCurve.Starxyz
        Dim ed = axisCurve.Endxyz
        ' Sentinels for the highest and lowest centre Z: the first matching face always beats them
        ' and starts its list.
        Dim topofset = CDbl(Integer.MinValue)
        Dim ftopofset = CDbl(Integer.MaxValue)
        ' Each face goes down exactly one branch; one CptFace wrapper is shared by every list that
        ' branch adds it to.
        For Each face In Solid.Solid.Faces
            Dim temFace = New CptFace(face)
            If TypeOf face Is CXSolidClass.CxPlanarFace Then
                Dim normal = DirectCast(face, CXSolidClass.CxPlanarFace).ComputeNormal(Nothing)
                ' Upward faces (normal Z about +1) take this branch only when isCt is set;
                ' otherwise they fall to the general branch below.
                If isCt AndAlso Math.Abs(normal.Z - 1) < PRECISION Then
                    Dim temZ = (face.Box.Max + face.Box.Min) / 2
                    colBrushFace.Add(temFace)
                    brushArea += face.Area
                    ' A face level with the current top, within PRECISION, joins the list; a
                    ' higher one starts a new list. For example, centres at Z 3000, 3000 and then
                    ' 3200 leave only the third face.
                    If Math.Abs(temZ.Z - topofset) < PRECISION Then
                        topestFaces.Add(temFace)
                    ElseIf temZ.Z > topofset Then
                        topofset = temZ.Z
                        topestFaces = New List(Of CptFace)
                        topestFaces.Add(temFace)
                    End If
                ElseIf Math.Abs(normal.Z + 1) < PRECISION Then
                    Dim bottomCenter = (face.Box.Max + face.Box.Min) / 2
                    colBrushFace.Add(temFace)
                    colTempliteFace.Add(temFace)
                    brushArea += face.Area
                    templeteArea += face.Area
                    ' Mirrors the top tracking toward the minimum. For example, bottoms at 0, -200
                    ' and -200 leave a list of the two faces at -200.
                    If Math.Abs(bottomCenter.Z - ftopofset) < PRECISION Then
                        lowestFaces.Add(temFace)
                    ElseIf bottomCenter.Z < ftopofset Then
                        ftopofset = bottomCenter.Z
                        lowestFaces = New List(Of CptFace)
                        lowestFaces.Add(temFace)
                    End If
                Else
                    ' Only faces that the axis curve actually passes through can be end faces; the
                    ' rest go straight to the general rule.
                    If CalcGeometry3D.IsCurveFaceIntersect(axisCurve, face) Then
                        If TypeOf axisCurve Is CXSolidClass.CxLine Then
                            ' A normal within 75 degrees of the axis direction or its reverse
                            ' marks an end face. For example, 10 or 170 degrees qualify, while 80
                            ' degrees does not.
                            If Math.Abs(normal.GetTowVectorAngle(DirectCast(axisCurve, CXSolidClass.CxLine).Direction)) < 75 OrElse
                                Math.Abs(normal.GetTowVectorAngle(DirectCast(axisCurve, CXSolidClass.CxLine).Direction) - 180) < 75 Then
                                ' Only the first end face becomes sideFace; later end faces still
                                ' go into dtFaces and add to dtArea.
                                If sideFace Is Nothing Then
                                    sideFace = temFace
                                    sideArea = face.Area
                                End If
                                ' End faces join the end, brush and mould lists, but their area
                                ' goes only to dtArea. Continue For skips the general area rules
                                ' below.
                                dtFaces.Add(temFace)
                                colBrushFace.Add(temFace)
                                colTempliteFace.Add(temFace)
                                dtArea += face.Area
                                Continue For
                            ElseIf Math.Abs(normal.GetTowVectorAngle(DirectCast(axisCurve, CXSolidClass.CxLine).Direction) - 90) < PRECISION Then
                                '实体面面与模板线垂直不布置
                            Else
                                ' Normals between 75 and 105 degrees, other than about 90, drop
                                ' the face from every list and total.
                                Continue For
                            End If
                        ElseIf TypeOf axisCurve Is CXSolidClass.CxArc Then
                            ' For an arc axis there is no single direction to compare with, so any
                            ' vertical face (normal Z about 0) that the arc crosses is an end
                            ' face.
                            If Math.Abs(normal.Z) < PRECISION Then
                                If sideFace Is Nothing Then
                                    sideFace = temFace
                                    sideArea = face.Area
                                End If
                                dtFaces.Add(temFace)
                                colBrushFace.Add(temFace)
                                colTempliteFace.Add(temFace)
                                dtArea += face.Area
                                Continue For
                            End If
                        End If
                    End If
                    ' Faces whose normal is more than 60 degrees from +Z count as mould. For
                    ' example, a vertical side at 90 degrees counts, while a 45-degree slope or an
                    ' upward top counts only as brush.
                    If normal.GetTowVectorAngle(CXSolidClass.CxXYZ.BasisZ) > 60 Then
                        colTempliteFace.Add(temFace)
                        templeteArea += face.Area
                    End If
                    colBrushFace.Add(temFace)
                    brushArea += face.Area
                End If
            Else
                ' Non-planar faces have no single normal, so they count fully as both mould and
                ' brush.
                colTempliteFace.Add(temFace)
                colBrushFace.Add(temFace)
                templeteArea += face.Area
                brushArea += face.Area
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns this girder's axis as a new straight graphic, with each end either kept or moved
    ''' according to the crossing girders and pole areas there. colGirder is only read, not changed.
    ''' </summary>
    Public Function ConstructQFGGirderLocationGraphy(ByRef colGirder As List(Of QFGGirderCptInfo),
                                                     ByVal colKQPole As List(Of PoleCptInfo)) As GraphicsBlock
        ' Arc axes, non-line components and an empty girder list all return the existing
        ' LineGraphics object itself, with no end adjustment.
        If TypeOf LineGraphics Is ArcBlock Then
            Return LineGraphics
        End If
        If Not IsLineCpt Then
            Return LineGraphics
        End If
        If colGirder Is Nothing OrElse colGirder.Count = 0 Then
            Return LineGraphics
        End If

        Dim girderbeg As New PointDouble()
        Dim girderend As New PointDouble()
        ' The begin and end points here drive every containment test and are the base for any
        ' extension.
        LineGraphics.GetBegEndPoint(girderbeg, girderend)
        Dim judge = New Judgement()
        ' Whether this girder is of the LL type decides later which neighbours may affect its
        ' ends.
        Dim isCurLL = judge.IsLL(Type)
        Dim colOverlapGraphy = New Collection()
        Dim crossType As Integer
        Dim isSameSize As Boolean
        ' Pole areas are kept only if the pole crosses this girder, overlaps its area and contains
        ' one of its endpoints. An endpoint inside such an area is later kept as it is.
        If Not colKQPole Is Nothing AndAlso colKQPole.Count > 0 Then
            For Each itemPole In colKQPole
                crossType = 0
                ' crossType is reset before each IsCross call; only the Boolean result is used
                ' here.
                If Not (Me.IsCross(itemPole, crossType)) Then Continue For
                If itemPole.AreaGraphics Is Nothing Then Continue For
                If Not (GraphicsMathLib.OverlayClass.IsOverGraphy(itemPole.AreaGraphics, Me.AreaGraphics)) Then Continue For
                If GraphicsMathLib.LayerObjectClass.IsVisible(itemPole.AreaGraphics, girderbeg) OrElse
                    GraphicsMathLib.LayerObjectClass.IsVisible(itemPole.AreaGraphics, girderend) Then
                    colOverlapGraphy.Add(itemPole.AreaGraphics)
                End If
            Next
        End If

        Dim colsamebegGirder = New List(Of BaseGirderCptInfo)
        Dim colsameEndGirder = New List(Of BaseGirderCptInfo)
        ' Each crossing, overlapping girder is put in the begin list if its area holds or touches
        ' girderbeg, otherwise in the end list if it holds the end. A girder that holds both
        ' endpoints goes into the begin list only.
        For Each item In colGirder
            crossType = 0
            If Not (Me.IsCross(item, crossType)) Then Continue For
            If Not (GraphicsMathLib.OverlayClass.IsOverGraphy(Me.AreaGraphics, item.AreaGraphics)) Then Continue For
            If item.LineGraphics Is Nothing Then Continue For
            If GraphicsMathLib.LayerObjectClass.IsVisible(item.AreaGraphics, girderbeg) OrElse
                GraphicsMathLib.OverlayClass.IsOnObjPath(item.AreaGraphics, girderbeg) Then
                colsamebegGirder.Add(item)
            ElseIf GraphicsMathLib.LayerObjectClass.IsVisible(item.AreaGraphics, girderend) OrElse
                    GraphicsMathLib.OverlayClass.IsOnObjPath(item.AreaGraphics, girderend) Then
                colsameEndGirder.Add(item)
            End If
        Next

        ' Both points start unset. IsPtDblNothing later tells whether any rule has assigned them,
        ' and each falls back to the original endpoint if none has.
        Dim extBeg As New PointDouble()
        Dim extEnd As New PointDouble()
        '计算增加的

        If colsamebegGirder.Count > 0 Then
            ' An endpoint that lies in a crossing pole area keeps its original position, and the
            ' girder loop below is then skipped.
            If colOverlapGraphy.Count > 0 Then
                For Each itemGraphy As GraphicsBlock In colOverlapGraphy
                    If GraphicsMathLib.LayerObjectClass.IsVisible(itemGraphy, girderbeg) OrElse
                       GraphicsMathLib.OverlayClass.IsOnObjPath(itemGraphy, girderbeg) Then
                        extBeg = girderbeg
                        Exit For
                    End If
                Next
            End If
            If GraphicsMathLib.ComponentMath.IsPtDblNothing(extBeg) Then
                For Each item In colsamebegGirder
                    ' Only family instances other than this girder, whose axis is not parallel to
                    ' this one, can change the begin point.
                    If Not item.IsFamilyInstance Then Continue For
                    If item.Id = Me.Id Then Continue For
                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(item.LineGraphics, LineGraphics) Then Continue For
                    Dim beg As New PointDouble()
                    Dim ed As New PointDouble()
                    item.LineGraphics.GetBegEndPoint(beg, ed)
                    Dim isCurPointLL = False
                    Dim isItemLL = judge.IsLL(item.Type)
                    ' An LL neighbour is considered only when this girder is also LL. A non-LL
                    ' neighbour of an LL girder skips the size tests below.
                    If isItemLL Then
                        If Not isCurLL Then Continue For
                    ElseIf isCurLL Then
                        isCurPointLL = True
                    End If
                    If Not isCurPointLL Then
                        ' Size filter: taller neighbours are skipped. An equal-height neighbour
                        ' counts only if it shares an endpoint and IsBigger(Me, item) is False.
                        ' For example, with Height 600, a 500 neighbour passes and a 700 one is
                        ' skipped.
                        If item.Height > Height Then
                            Continue For
                        ElseIf item.Height = Height Then
                            If GraphicsMathLib.ComponentMath.IsSamePoint(girderbeg, beg) OrElse
                               GraphicsMathLib.ComponentMath.IsSamePoint(girderbeg, ed) OrElse
                               GraphicsMathLib.ComponentMath.IsSamePoint(girderend, beg) OrElse
                               GraphicsMathLib.ComponentMath.IsSamePoint(girderend, ed) Then
                                isSameSize = False
                                If GirderLineCptInfo.IsBigger(Me, item, isSameSize) Then
                                    Continue For
                                End If
                            Else
                                Continue For
                            End If
                        End If
                    End If

                    Dim tempExtLineLength As Double = 0
                    ' The neighbour holds the begin point, or touches it while this axis lies over
                    ' its area.
                    If GraphicsMathLib.LayerObjectClass.IsVisible(item.AreaGraphics, girderbeg) OrElse
                        (GraphicsMathLib.OverlayClass.IsOnObjPath(item.AreaGraphics, girderbeg) _
                         AndAlso GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(LineGraphics, item.AreaGraphics)) Then
                        ' A lone neighbour whose area this axis does not run over gives no
                        ' extension.
                        If colsamebegGirder.Count = 1 AndAlso
                            Not GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(LineGraphics, item.AreaGraphics) Then
                            Continue For
                        ElseIf colsamebegGirder.Count = 2 Then
                            Dim temGirder1 = colsamebegGirder(0)
                            Dim temGirder2 = colsamebegGirder(1)
                            If (temGirder1.Id <> Id AndAlso temGirder1.Id <> item.Id) Then
                                If (IsThreeGirderSameEndPoint(temGirder1, CInt(Height), girderbeg)) Then
                                    extBeg = girderbeg
                                    Exit For
                                End If
                            ElseIf (IsThreeGirderSameEndPoint(temGirder2, CInt(Height), girderbeg)) Then
                                extBeg = girderbeg
                                Exit For
                            End If
                        End If

                        ' With two or more girders here, any of them at least as tall as this one
                        ' blocks the extension. For example, Height 800 against 600 and 500 goes
                        ' on, but against 800 it does not.
                        If colsamebegGirder.Count >= 2 Then
                            Dim isNotBigger As Boolean = True
                            For Each begitem In colsamebegGirder
                                If begitem.Height >= Height Then
                                    isNotBigger = False
                                    Exit For
                                End If
                            Next
                            If Not isNotBigger Then Continue For

                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(item.LineGraphics, LineGraphics) Then Continue For
                            ' The neighbour must also be the largest of the other non-parallel
                            ' girders in the list, by height and then by width, to set the
                            ' extension.
                            Dim isBigThanBegObj = True
                            For Each items In colsamebegGirder
                                If items.Id = item.Id Then Continue For
                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(LineGraphics, items.LineGraphics) Then Continue For
                                If item.Height < items.Height Then
                                    isBigThanBegObj = False
                                    Exit For
                                ElseIf item.Height = items.Height AndAlso item.Width < items.Width Then
                                    isBigThanBegObj = False
                                    Exit For
                                End If
                            Next
                            If Not isBigThanBegObj Then Continue For
                        End If

                        ' Angle of this girder's own axis, measured from the begin point toward
                        ' the end point; it gives the direction for GetExtendPt.
                        Dim curAng = GraphicsMathLib.ComponentMath.GetLineAngle(girderbeg, girderend)
                        Dim coll = BaseGraphy.TransAreaobjToLineObj(item.AreaGraphics)

                        ' The extension length is the distance from the endpoint to an outline
                        ' edge of the neighbour that is parallel to the neighbour's axis and not
                        ' over this girder's area. When several edges qualify, the last one wins;
                        ' when none do, the length stays 0.
                        For Each itemGraphy As GraphicsBlock In coll
                            If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(itemGraphy, AreaGraphics) Then Continue For
                            If Not GraphicsMathLib.LayerObjectClass.IsParallelObj(itemGraphy, item.LineGraphics) Then Continue For
                            Dim itembeg = New PointDouble()
                            Dim itemed = New PointDouble()
                            itemGraphy.GetBegEndPoint(itembeg, itemed)
                            tempExtLineLength = GraphicsMathLib.ComponentMath.GetPtToLine(itembeg, itemed, girderbeg)
                        Next
                        ' The first neighbour that gets this far sets the point, and Exit For ends
                        ' the search.
                        extBeg = GraphicsMathLib.ComponentMath.GetExtendPt(girderbeg, curAng, tempExtLineLength)
                        Exit For
                    ElseIf GraphicsMathLib.LayerObjectClass.IsVisible(item.AreaGraphics, girderend) OrElse
                            (GraphicsMathLib.OverlayClass.IsOnObjPath(item.AreaGraphics, girderend) _
                             AndAlso GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(LineGraphics, item.AreaGraphics)) Then
                        If colsamebegGirder.Count = 1 AndAlso
                            Not GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(LineGraphics, item.AreaGraphics) Then
                            Continue For
                        ElseIf colsamebegGirder.Count = 2 Then
                            Dim temGirder1 = colsamebegGirder(0)
                            Dim temGirder2 = colsamebegGirder(1)
                            If (temGirder1.Id <> Id AndAlso temGirder1.Id <> item.Id) Then
                                If (IsThreeGirderSameEndPoint(temGirder1, CInt(Height), girderend)) Then
                                    extBeg = girderend
                                    Exit For
                                End If
                            ElseIf (IsThreeGirderSameEndPoint(temGirder2, CInt(Height), girderend)) Then
                                extBeg = girderend
                                Exit For
                            End If
                        End If

                        If colsamebegGirder.Count >= 2 Then
                            Dim isNotBigger As Boolean = True
                            For Each begitem In colsamebegGirder
                                If begitem.Height >= Height Then
                                    isNotBigger = False
                                    Exit For
                                End If
                            Next
                            If Not isNotBigger Then Continue For

                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(item.LineGraphics, LineGraphics) Then Continue For
                            Dim isBigThanBegObj = True
                            For Each items In colsamebegGirder
                                If items.Id = item.Id Then Continue For
                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(LineGraphics, items.LineGraphics) Then Continue For
                                If item.Height < items.Height Then
                                    isBigThanBegObj = False
                                    Exit For
                                ElseIf item.Height = items.Height AndAlso item.Width < items.Width Then
                                    isBigThanBegObj = False
                                    Exit For
                                End If
                            Next
                            If Not isBigThanBegObj Then Continue For
                        End If

                        Dim curAng = GraphicsMathLib.ComponentMath.GetLineAngle(girderend, girderbeg)
                        Dim coll = BaseGraphy.TransAreaobjToLineObj(item.AreaGraphics)

                        For Each itemGraphy As GraphicsBlock In coll
                            If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(itemGraphy, AreaGraphics) Then Continue For
                            If Not GraphicsMathLib.LayerObjectClass.IsParallelObj(itemGraphy, item.LineGraphics) Then Continue For
                            Dim itembeg = New PointDouble()
                            Dim itemed = New PointDouble()
                            itemGraphy.GetBegEndPoint(itembeg, itemed)
                            tempExtLineLength = GraphicsMathLib.ComponentMath.GetPtToLine(itembeg, itemed, girderend)
                        Next
                        extBeg = GraphicsMathLib.ComponentMath.GetExtendPt(girderend, curAng, tempExtLineLength)
                        Exit For
                    End If
                Next
            End If
            ' No rule applied, so the begin point stays where it was.
            If GraphicsMathLib.ComponentMath.IsPtDblNothing(extBeg) Then extBeg = girderbeg
        Else
            extBeg = girderbeg
        End If

        ' The end side repeats the begin-side rules using colsameEndGirder, and stores its result
        ' in extEnd.
        If colsameEndGirder.Count > 0 Then
            If colOverlapGraphy.Count > 0 Then
                ' A crossing pole area at the end point keeps that point as it is.
                For Each itemGraphy As GraphicsBlock In colOverlapGraphy
                    If GraphicsMathLib.LayerObjectClass.IsVisible(itemGraphy, girderend) OrElse
                       GraphicsMathLib.OverlayClass.IsOnObjPath(itemGraphy, girderend) Then
                        extEnd = girderend
                        Exit For
                    End If
                Next
            End If
            If GraphicsMathLib.ComponentMath.IsPtDblNothing(extEnd) Then
                ' The same filters as on the begin side: family instance, not this girder, not
                ' parallel, LL rule and size rule.
                For Each item In colsameEndGirder
                    If Not item.IsFamilyInstance Then Continue For
                    If item.Id = Me.Id Then Continue For
                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(item.LineGraphics, LineGraphics) Then Continue For
                    Dim beg As New PointDouble()
                    Dim ed As New PointDouble()
                    item.LineGraphics.GetBegEndPoint(beg, ed)
                    Dim isCurPointLL = False
                    Dim isItemLL = judge.IsLL(item.Type)
                    If isItemLL Then
                        If Not isCurLL Then Continue For
                    ElseIf isCurLL Then
                        isCurPointLL = True
                    End If
                    If Not isCurPointLL Then
                        If item.Height > Height Then
                            Continue For
                        ElseIf item.Height = Height Then
                            If GraphicsMathLib.ComponentMath.IsSamePoint(girderbeg, beg) OrElse
                               GraphicsMathLib.ComponentMath.IsSamePoint(girderbeg, ed) OrElse
                               GraphicsMathLib.ComponentMath.IsSamePoint(girderend, beg) OrElse
                               GraphicsMathLib.ComponentMath.IsSamePoint(girderend, ed) Then
                                isSameSize = False
                                If GirderLineCptInfo.IsBigger(Me, item, isSameSize) Then
                                    Continue For
                                End If
                            Else
                                Continue For
                            End If
                        End If
                    End If

                    Dim tempExtLineLength As Double = 0
                    ' A neighbour in the end list that holds the begin point is measured from
                    ' girderbeg, and the result goes into extEnd.
                    If GraphicsMathLib.LayerObjectClass.IsVisible(item.AreaGraphics, girderbeg) OrElse
                        (GraphicsMathLib.OverlayClass.IsOnObjPath(item.AreaGraphics, girderbeg) _
                         AndAlso GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(LineGraphics, item.AreaGraphics)) Then
                        If colsameEndGirder.Count = 1 AndAlso
                            Not GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(LineGraphics, item.AreaGraphics) Then
                            Continue For
                        ElseIf colsameEndGirder.Count = 2 Then
                            Dim temGirder1 = colsameEndGirder(0)
                            Dim temGirder2 = colsameEndGirder(1)
                            If (temGirder1.Id <> Id AndAlso temGirder1.Id <> item.Id) Then
                                If (IsThreeGirderSameEndPoint(temGirder1, CInt(Height), girderbeg)) Then
                                    extEnd = girderbeg
                                    Exit For
                                End If
                            ElseIf (IsThreeGirderSameEndPoint(temGirder2, CInt(Height), girderbeg)) Then
                                extEnd = girderbeg
                                Exit For
                            End If
                        End If

                        ' This girder must be strictly taller than everything in the end list, and
                        ' the neighbour the largest of the others, before an extension length is
                        ' computed.
                        If colsameEndGirder.Count >= 2 Then
                            Dim isNotBigger As Boolean = True
                            For Each begitem In colsameEndGirder
                                If begitem.Height >= Height Then
                                    isNotBigger = False
                                    Exit For
                                End If
                            Next
                            If Not isNotBigger Then Continue For

                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(item.LineGraphics, LineGraphics) Then Continue For
                            Dim isBigThanBegObj = True
                            For Each items In colsameEndGirder
                                If items.Id = item.Id Then Continue For
                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(LineGraphics, items.LineGraphics) Then Continue For
                                If item.Height < items.Height Then
                                    isBigThanBegObj = False
                                    Exit For
                                ElseIf item.Height = items.Height AndAlso item.Width < items.Width Then
                                    isBigThanBegObj = False
                                    Exit For
                                End If
                            Next
                            If Not isBigThanBegObj Then Continue For
                        End If

                        Dim curAng = GraphicsMathLib.ComponentMath.GetLineAngle(girderbeg, girderend)
                        Dim coll = BaseGraphy.TransAreaobjToLineObj(item.AreaGraphics)

                        ' The last parallel outline edge not over this girder's area decides the
                        ' extension distance.
                        For Each itemGraphy As GraphicsBlock In coll
                            If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(itemGraphy, AreaGraphics) Then Continue For
                            If Not GraphicsMathLib.LayerObjectClass.IsParallelObj(itemGraphy, item.LineGraphics) Then Continue For
                            Dim itembeg = New PointDouble()
                            Dim itemed = New PointDouble()
                            itemGraphy.GetBegEndPoint(itembeg, itemed)
                            tempExtLineLength = GraphicsMathLib.ComponentMath.GetPtToLine(itembeg, itemed, girderbeg)
                        Next
                        extEnd = GraphicsMathLib.ComponentMath.GetExtendPt(girderbeg, curAng, tempExtLineLength)
                        Exit For
                    ElseIf GraphicsMathLib.LayerObjectClass.IsVisible(item.AreaGraphics, girderend) OrElse
                             (GraphicsMathLib.OverlayClass.IsOnObjPath(item.AreaGraphics, girderend) _
                              AndAlso GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(LineGraphics, item.AreaGraphics)) Then
                        If colsameEndGirder.Count = 1 AndAlso
                            Not GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(LineGraphics, item.AreaGraphics) Then
                            Continue For
                        ElseIf colsameEndGirder.Count = 2 Then
                            Dim temGirder1 = colsameEndGirder(0)
                            Dim temGirder2 = colsameEndGirder(1)
                            If (temGirder1.Id <> Id AndAlso temGirder1.Id <> item.Id) Then
                                If (IsThreeGirderSameEndPoint(temGirder1, CInt(Height), girderend)) Then
                                    extEnd = girderend
                                    Exit For
                                End If
                            ElseIf (IsThreeGirderSameEndPoint(temGirder2, CInt(Height), girderend)) Then
                                extEnd = girderend
                                Exit For
                            End If
                        End If

                        ' The same tallest-girder and largest-neighbour tests as above, applied to
                        ' the end list.
                        If colsameEndGirder.Count >= 2 Then
                            Dim isNotBigger As Boolean = True
                            For Each begitem In colsameEndGirder
                                If begitem.Height >= Height Then
                                    isNotBigger = False
                                    Exit For
                                End If
                            Next
                            If Not isNotBigger Then Continue For

                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(item.LineGraphics, LineGraphics) Then Continue For
                            Dim isBigThanBegObj = True
                            For Each items In colsameEndGirder
                                If items.Id = item.Id Then Continue For
                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(LineGraphics, items.LineGraphics) Then Continue For
                                If item.Height < items.Height Then
                                    isBigThanBegObj = False
                                    Exit For
                                ElseIf item.Height = items.Height AndAlso item.Width < items.Width Then
                                    isBigThanBegObj = False
                                    Exit For
                                End If
                            Next
                            If Not isBigThanBegObj Then Continue For
                        End If

                        Dim curAng = GraphicsMathLib.ComponentMath.GetLineAngle(girderend, girderbeg)
                        Dim coll = BaseGraphy.TransAreaobjToLineObj(item.AreaGraphics)
                        ' As on the begin side, the length stays 0 if no outline edge qualifies.
                        For Each itemGraphy As GraphicsBlock In coll
                            If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(itemGraphy, AreaGraphics) Then Continue For
                            If Not GraphicsMathLib.LayerObjectClass.IsParallelObj(itemGraphy, item.LineGraphics) Then Continue For
                            Dim itembeg = New PointDouble()
                            Dim itemed = New PointDouble()
                            itemGraphy.GetBegEndPoint(itembeg, itemed)
                            tempExtLineLength = GraphicsMathLib.ComponentMath.GetPtToLine(itembeg, itemed, girderend)
                        Next
                        extEnd = GraphicsMathLib.ComponentMath.GetExtendPt(girderend, curAng, tempExtLineLength)
                        Exit For
                    End If
                Next
            End If
            ' If nothing set extEnd, the original end point is kept.
            If GraphicsMathLib.ComponentMath.IsPtDblNothing(extEnd) Then extEnd = girderend
        Else
            extEnd = girderend
        End If

        ' Only the two endpoints are carried over, so the result is always a straight segment,
        ' even where neither end was moved.
        Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(extBeg, extEnd)
    End Function
End Class
