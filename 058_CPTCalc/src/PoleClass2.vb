' Works out, for a Revit pole or wall, how much volume of the crossing walls and member solids
' falls inside its plan area, split by component type. GetGZZMYCWallVolume walks the height bands
' of the host's area, clips each band to the pole's vertical range, and gets the overlapping
' footprints through GetLevelAreaGraphyWithWall. It then groups them by elevation, reduces them to
' non-overlapping pieces and adds area times crossing height into one ByRef total per type.
' GetLevelAreaGraphyWithWall turns each crossing element into a footprint plus whole-millimetre
' top and bottom heights, keeping only those that cross the host vertically and overlap the given
' area in plan.
Imports System.Drawing.Drawing2D
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.IFC
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CptLib
Imports Microsoft.VisualBasic.Compatibility
Imports NPOI
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel
Imports CadLib
Imports GraphicsMathLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Only adds to yzzVol, yzlVol, yzqVol, twallVol, yzbVol and yzneqVol, so the caller must set
    ''' them before the call; col3DCheckId gathers the id of every element that contributed volume.
    ''' </summary>
    Private Sub GetGZZMYCWallVolume(ByVal pole As Element, ByVal colGZZMYCParam As Collection,
                                 ByVal poleUpheight As Double, ByVal poleDownheight As Double, ByVal colCrossYZZ As Collection,
                                 ByVal colCrossYZL As Collection, ByVal colCrossYZQ As Collection, colCrossTwall As Collection,
                                 ByRef twallParam As List(Of OverObjClass), ByRef yzzVol As Double, ByRef yzlVol As Double, ByRef yzqVol As Double,
                                 ByRef twallVol As Double,
                                 ByRef col3DCheckId As Collection, ByRef yzbVol As Double, colCrossYZB As Collection, ByRef yzneqVol As Double)
        ' When all five crossing collections are empty or Nothing, nothing is computed and every
        ' ByRef total is left as the caller passed it.
        If (Not colCrossTwall Is Nothing AndAlso colCrossTwall.Count <> 0) OrElse _
            (Not colCrossYZZ Is Nothing AndAlso colCrossYZZ.Count <> 0) OrElse (Not colCrossYZL Is Nothing AndAlso colCrossYZL.Count <> 0) OrElse _
            (Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count <> 0) OrElse (Not colCrossYZB Is Nothing AndAlso colCrossYZB.Count <> 0) Then
            Dim upheight As Double
            Dim downHeight As Double
            Dim areaGraphy As GraphicsBlock
            For Each aGzzMycParam As LevelAreaGraphy In colGZZMYCParam
                upheight = aGzzMycParam.upheight
                downHeight = aGzzMycParam.downheight
                areaGraphy = aGzzMycParam.areaGraphy

                ' A band lying wholly above or below the pole's range is skipped; a band that only
                ' touches it at one height still passes and is clipped to zero thickness below.
                If upheight < poleDownheight OrElse poleUpheight < downHeight Then
                    Continue For
                End If

                ' Clips the band to the pole's range, so a band from -100 to 6000 on a pole from 0
                ' to 3000 is measured as 0 to 3000.
                If downHeight < poleDownheight Then
                    downHeight = poleDownheight
                End If
                If upheight > poleUpheight Then
                    upheight = poleUpheight
                End If

                ' Holds the member type names that GetOverObjWithoutRepeat works with; each name
                ' is both value and key, and Collection.Add throws on a repeated key, so these six
                ' names must all differ.
                Dim mcolYZZGeometry As New Collection
                mcolYZZGeometry.Add(strYZZ, strYZZ)
                mcolYZZGeometry.Add(strYZL, strYZL)
                mcolYZZGeometry.Add(strYZQ, strYZQ)
                mcolYZZGeometry.Add(strYZQBW, strYZQBW)
                mcolYZZGeometry.Add(strYZB, strYZB)
                mcolYZZGeometry.Add(strYZNEQ, strYZNEQ)

                ' Holds the inner and outer wall type names, handed to GetOverObjWithoutRepeat
                ' separately from the member names.
                Dim myCol3D As New Collection
                myCol3D.Add(strInnerTwall, strInnerTwall)
                myCol3D.Add(strOuterTwall, strOuterTwall)

                ' Passes the clipped band heights and no earlier footprint list, so only the
                ' crossing collections supply footprints for this band.
                Dim poleWallGirderAreaParam = GetLevelAreaGraphyWithWall(pole, 1.0#, areaGraphy, upheight, downHeight, Nothing, colCrossYZZ, colCrossYZL, colCrossYZQ, colCrossTwall, twallParam, colCrossYZB)
                ' Groups the footprints by elevation; a band where nothing crosses gives no groups
                ' and is skipped.
                Dim colLevelAreaNotRepeat = OrderAreaGraphysByElevation(poleWallGirderAreaParam)
                If colLevelAreaNotRepeat Is Nothing OrElse colLevelAreaNotRepeat.Count <= 0 Then
                    Continue For
                End If
                ' Describes the clipped band itself under the pole's id; it is the reference shape
                ' that the grouped footprints are compared against.
                Dim thisOverObjClass As New OverObjClass
                thisOverObjClass.obj = areaGraphy
                ' CInt rounds to the nearest whole number with ties to even, so a band top of
                ' 1234.5 is stored as 1234.
                thisOverObjClass.upHeight = CInt(upheight)
                thisOverObjClass.downHeight = CInt(downHeight)
                thisOverObjClass.id = pole.Id.IntegerValue

                For Each thisLevelAreaGraphys In colLevelAreaNotRepeat
                    If thisLevelAreaGraphys.Count = 0 Then
                        Continue For
                    End If
                    Dim thisOverObjClasses As New List(Of OverObjClass)
                    ' Rebuilds each footprint as an OverObjClass keyed by its element id, the form
                    ' GetOverObjWithoutRepeat takes.
                    For Each aArea As LevelAreaGraphy In thisLevelAreaGraphys
                        Dim aOverobjclass As New OverObjClass
                        aOverobjclass.obj = aArea.areaGraphy
                        aOverobjclass.upHeight = CInt(aArea.upheight)
                        aOverobjclass.downHeight = CInt(aArea.downheight)
                        aOverobjclass.id = aArea.elem.Id.IntegerValue
                        thisOverObjClasses.Add(aOverobjclass)
                    Next

                    Dim myOverObjClasses As List(Of OverObjClass) = Nothing '存放不重叠的全部
                    ' myOverObjClasses starts as Nothing and is filled ByRef; if it comes back
                    ' Nothing or empty the group adds no volume.
                    GetOverObjWithoutRepeat(thisOverObjClass, mcolYZZGeometry, myCol3D, thisOverObjClasses, myOverObjClasses)
                    If myOverObjClasses IsNot Nothing AndAlso myOverObjClasses.Count > 0 Then
                        For Each aOverObjClass As OverObjClass In myOverObjClasses
                            ' A zero id names no element, so the piece is skipped before it is
                            ' looked up in the document below.
                            If IsDBNull(aOverObjClass.id) OrElse aOverObjClass.id = 0 Then
                                Continue For
                            End If
                            Dim myHeight As Integer = 0
                            ' IsCross gives the height the piece shares with the clipped band in
                            ' myHeight; only that shared height counts, so a piece from 1000 to
                            ' 5000 in a band from 0 to 3000 counts 2000.
                            If IsCross(CInt(upheight), CInt(downHeight), aOverObjClass.upHeight, aOverObjClass.downHeight, myHeight) Then
                                Dim thisWallElem = m_doc.GetElement(New ElementId(aOverObjClass.id))
                                ' The type comes from the element's WallParamName property, not
                                ' from which crossing collection it came in, so that property
                                ' decides which total grows.
                                Dim thisdatatype = ElevationLib.MemoryProperDataClass.GetComponentClassName(thisWallElem, m_doc, _
                                               WallParamName)
                                If thisdatatype = strInnerTwall OrElse thisdatatype = strOuterTwall Then
                                    ' Volume is plan area times shared height; an area of 250000
                                    ' and a height of 2000 add 500000000. Inner and outer walls
                                    ' share one total.
                                    twallVol += aOverObjClass.obj.CalcArea() * myHeight
                                ElseIf thisdatatype = strYZZ Then
                                    yzzVol += aOverObjClass.obj.CalcArea() * myHeight
                                ElseIf thisdatatype = strYZL Then
                                    yzlVol += aOverObjClass.obj.CalcArea() * myHeight
                                ElseIf thisdatatype = strYZQ OrElse thisdatatype = strYZQBW Then
                                    yzqVol += aOverObjClass.obj.CalcArea() * myHeight
                                ElseIf thisdatatype = strYZB Then
                                    yzbVol += aOverObjClass.obj.CalcArea() * myHeight
                                ElseIf thisdatatype = strYZNEQ Then
                                    yzneqVol += aOverObjClass.obj.CalcArea() * myHeight
                                End If
                                ' Collection.Add throws on a repeated key, so the string id is
                                ' checked first; an element met in several bands or groups is
                                ' recorded only once.
                                If col3DCheckId.Contains(aOverObjClass.id.ToString) = False Then
                                    col3DCheckId.Add(aOverObjClass.id, aOverObjClass.id.ToString)
                                End If
                            End If
                        Next
                    End If
                Next
            Next
        End If
    End Sub



    ''' <summary>
    ''' Returns one LevelAreaGraphy per crossing element, or per extra footprint passed in, that
    ''' crosses the host vertically and overlaps areaGraphy in plan. twallParam gets a matching
    ''' OverObjClass for each element-derived entry, whatever its type.
    ''' </summary>
    Public Function GetLevelAreaGraphyWithWall(ByVal host As Element, ByVal xs As Double,
        ByVal areaGraphy As GraphicsBlock, ByVal poleWallGirderAreaParam As List(Of OverObjClass), ByVal colCrossYZZ As Collection,
                               ByVal colCrossYZL As Collection, ByVal colCrossYZQ As Collection, colCrossTwall As Collection,
                                 ByRef twallParam As List(Of OverObjClass), colCrossYZB As Collection) As List(Of LevelAreaGraphy)
        Dim returnList As New List(Of LevelAreaGraphy)
        ' twallParam is replaced here, before the early return, so the caller gets a new empty
        ' list even when nothing crosses, and any list it passed in is dropped.
        twallParam = New List(Of OverObjClass)
        ' With every crossing collection empty, the early return also skips
        ' poleWallGirderAreaParam, so those footprints are not returned alone.
        If (colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0) AndAlso (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) AndAlso _
               (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) AndAlso (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) AndAlso _
               (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) Then
            Return returnList
        End If
        Dim minHeight As Double = 0R
        Dim maxHeight As Double = 0R
        ' The host's type, read through PolePropertyName, decides whether pole or wall heights are
        ' read; if it is neither, minHeight and maxHeight stay 0 and only elements crossing that
        ' zero range are kept.
        Dim compentype As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(host, m_doc, _
                                                                      PolePropertyName)
        Dim disclass As New Judgement
        If disclass.IsPole(compentype) Then
            ' minHeight and maxHeight fill the same argument slots that myup and Mydown fill in
            ' the wall call below, and are then passed to IsCross in the slots where each
            ' candidate's up and then down heights follow.
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, host, minHeight, maxHeight)
        ElseIf disclass.IsWall(compentype) Then
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, host, minHeight, maxHeight)
        End If
        If colCrossTwall IsNot Nothing AndAlso colCrossTwall.Count > 0 Then
            For Each cTwall As Element In colCrossTwall
                Dim myscale As Double = 1.0
                ' myscale is fixed at 1.0, so any xs other than 1 skips every wall, and walls are
                ' only gathered when xs is 1.
                If System.Math.Abs(xs - 1.0) > 0.0001 AndAlso System.Math.Abs(myscale - 1.0) < 0.0001 Then
                    Continue For
                End If

                Dim Up As Integer = 0
                Dim Down As Integer = 0
                If System.Math.Abs(myscale - 1) < 0.0001 Then
                    Dim myup As Double = Up
                    Dim Mydown As Double = Down
                    ' Reads the wall's heights as Doubles, then rounds them to whole numbers for
                    ' the Integer comparisons below.
                    ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(cTwall.Document, cTwall, myup, Mydown)
                    Down = CInt(Mydown)
                    Up = CInt(myup)
                Else
                    Dim thisBox As BoundingBoxXYZ = cTwall.BoundingBox(CType(m_doc.GetElement(cTwall.OwnerViewId), View))
                    Dim wallUpHeight As Double = thisBox.Max.Z * 304.8
                    Dim wallDownHeight As Double = thisBox.Min.Z * 304.8
                    Up = CInt(wallUpHeight)
                    Down = CInt(wallDownHeight)
                End If
                Dim levelbottomHeight As Integer = CInt(minHeight)
                Dim leveltopHeigt As Integer = CInt(maxHeight)
                Dim twallUp As Integer = Up
                Dim twallDown As Integer = Down
                Dim myHeight As Integer = 0
                ' Keeps a wall only if its height range crosses the host's; the shared height in
                ' myHeight is not used here.
                If IsCross(levelbottomHeight, leveltopHeigt, twallUp, twallDown, myHeight) Then
                    Dim twallAreaGraphy = GetWallGraphy(cTwall)
                    If twallAreaGraphy Is Nothing Then
                        Continue For
                    End If

                    ' A wall with no footprint, or one whose footprint does not overlap the host
                    ' area in plan, is dropped.
                    If Not GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, twallAreaGraphy) Then
                        Continue For
                    End If

                    ' The entry for twallParam and the returned LevelAreaGraphy carry the same
                    ' footprint, heights and element, one as an id and one as the element.
                    Dim thisOverobjClass As New OverObjClass
                    thisOverobjClass.obj = twallAreaGraphy
                    thisOverobjClass.upHeight = Up
                    thisOverobjClass.downHeight = Down
                    thisOverobjClass.id = cTwall.Id.IntegerValue
                    twallParam.Add(thisOverobjClass)

                    Dim thisLevelAreaGraphy As New LevelAreaGraphy
                    thisLevelAreaGraphy.areaGraphy = twallAreaGraphy
                    thisLevelAreaGraphy.upheight = Up
                    thisLevelAreaGraphy.downheight = Down
                    thisLevelAreaGraphy.elem = cTwall
                    returnList.Add(thisLevelAreaGraphy)
                End If
            Next
        End If
        If colCrossYZZ IsNot Nothing AndAlso colCrossYZZ.Count <> 0 Then
            For Each lst As Element In colCrossYZZ
                ' Elements whose solid cannot be built are skipped without error.
                Dim yzzSolid = GetYZZSolid(lst)
                If yzzSolid Is Nothing Then Continue For
                Dim yzzSolidBox = yzzSolid.GetBoundingBox
                ' Bounding box Z values are local to the box, so the transform origin's Z is
                ' added, and the result is turned from Revit's internal feet into millimetres; a
                ' top of 10 feet with origin 0 gives 3048.
                Dim yzzSolidUp As Integer = CInt((yzzSolidBox.Max.Z + yzzSolidBox.Transform.Origin.Z) * 304.8)
                Dim yzzSolidDown As Integer = CInt((yzzSolidBox.Min.Z + yzzSolidBox.Transform.Origin.Z) * 304.8)
                Dim myHeight As Integer = 0
                Dim crossed = IsCross(CInt(minHeight), CInt(maxHeight), yzzSolidUp, yzzSolidDown, myHeight)
                If crossed = False Then Continue For
                ' The lowest face of the solid is used as the element's plan footprint for the
                ' overlap test and for later area sums.
                Dim bottomFace = CalcGeometry2D.GetSolidLowBottomFace(yzzSolid)
                If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, bottomFace) = False Then Continue For
                Dim thisOverobjClass As New OverObjClass
                thisOverobjClass.obj = bottomFace
                thisOverobjClass.upHeight = yzzSolidUp
                thisOverobjClass.downHeight = yzzSolidDown
                thisOverobjClass.id = lst.Id.IntegerValue
                twallParam.Add(thisOverobjClass)

                Dim thisLevelAreaGraphy As New LevelAreaGraphy
                thisLevelAreaGraphy.areaGraphy = bottomFace
                thisLevelAreaGraphy.upheight = yzzSolidUp
                thisLevelAreaGraphy.downheight = yzzSolidDown
                thisLevelAreaGraphy.elem = lst
                returnList.Add(thisLevelAreaGraphy)
            Next
        End If
        ' Same steps as the previous collection, using each element's GetYZBSolid.
        If colCrossYZB IsNot Nothing AndAlso colCrossYZB.Count <> 0 Then
            For Each lst As Element In colCrossYZB
                Dim yzbSolid = GetYZBSolid(lst)
                If yzbSolid Is Nothing Then Continue For
                Dim yzbSolidBox = yzbSolid.GetBoundingBox
                Dim yzbSolidUp As Integer = CInt((yzbSolidBox.Max.Z + yzbSolidBox.Transform.Origin.Z) * 304.8)
                Dim yzbSolidDown As Integer = CInt((yzbSolidBox.Min.Z + yzbSolidBox.Transform.Origin.Z) * 304.8)
                Dim myHeight As Integer = 0
                Dim crossed = IsCross(CInt(minHeight), CInt(maxHeight), yzbSolidUp, yzbSolidDown, myHeight)
                If crossed = False Then Continue For
                Dim bottomFace = CalcGeometry2D.GetSolidLowBottomFace(yzbSolid)
                If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, bottomFace) = False Then Continue For
                Dim thisOverobjClass As New OverObjClass
                thisOverobjClass.obj = bottomFace
                thisOverobjClass.upHeight = yzbSolidUp
                thisOverobjClass.downHeight = yzbSolidDown
                thisOverobjClass.id = lst.Id.IntegerValue
                twallParam.Add(thisOverobjClass)

                Dim thisLevelAreaGraphy As New LevelAreaGraphy
                thisLevelAreaGraphy.areaGraphy = bottomFace
                thisLevelAreaGraphy.upheight = yzbSolidUp
                thisLevelAreaGraphy.downheight = yzbSolidDown
                thisLevelAreaGraphy.elem = lst
                returnList.Add(thisLevelAreaGraphy)
            Next
        End If
        ' Same steps again, using GetYZQSolid for each element of this collection.
        If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count <> 0 Then
            For Each lst As Element In colCrossYZQ
                Dim yzqSolid = GetYZQSolid(lst)
                If yzqSolid Is Nothing Then Continue For
                Dim yzbSolidBox = yzqSolid.GetBoundingBox
                Dim yzbSolidUp As Integer = CInt((yzbSolidBox.Max.Z + yzbSolidBox.Transform.Origin.Z) * 304.8)
                Dim yzbSolidDown As Integer = CInt((yzbSolidBox.Min.Z + yzbSolidBox.Transform.Origin.Z) * 304.8)
                Dim myHeight As Integer = 0
                Dim crossed = IsCross(CInt(minHeight), CInt(maxHeight), yzbSolidUp, yzbSolidDown, myHeight)
                If crossed = False Then Continue For
                Dim bottomFace = CalcGeometry2D.GetSolidLowBottomFace(yzqSolid)
                If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, bottomFace) = False Then Continue For
                Dim thisOverobjClass As New OverObjClass
                thisOverobjClass.obj = bottomFace
                thisOverobjClass.upHeight = yzbSolidUp
                thisOverobjClass.downHeight = yzbSolidDown
                thisOverobjClass.id = lst.Id.IntegerValue
                twallParam.Add(thisOverobjClass)

                Dim thisLevelAreaGraphy As New LevelAreaGraphy
                thisLevelAreaGraphy.areaGraphy = bottomFace
                thisLevelAreaGraphy.upheight = yzbSolidUp
                thisLevelAreaGraphy.downheight = yzbSolidDown
                thisLevelAreaGraphy.elem = lst
                returnList.Add(thisLevelAreaGraphy)
            Next
        End If
        ' Walks the same collection a second time with GetYZQBWSolid, so one element can add two
        ' entries, one per solid kind, each with its own heights.
        If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count <> 0 Then
            For Each lst As Element In colCrossYZQ
                Dim yzqSolid = GetYZQBWSolid(lst)
                If yzqSolid Is Nothing Then Continue For
                Dim yzbSolidBox = yzqSolid.GetBoundingBox
                Dim yzbSolidUp As Integer = CInt((yzbSolidBox.Max.Z + yzbSolidBox.Transform.Origin.Z) * 304.8)
                Dim yzbSolidDown As Integer = CInt((yzbSolidBox.Min.Z + yzbSolidBox.Transform.Origin.Z) * 304.8)
                Dim myHeight As Integer = 0
                Dim crossed = IsCross(CInt(minHeight), CInt(maxHeight), yzbSolidUp, yzbSolidDown, myHeight)
                If crossed = False Then Continue For
                Dim bottomFace = CalcGeometry2D.GetSolidLowBottomFace(yzqSolid)
                If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, bottomFace) = False Then Continue For
                Dim thisOverobjClass As New OverObjClass
                thisOverobjClass.obj = bottomFace
                thisOverobjClass.upHeight = yzbSolidUp
                thisOverobjClass.downHeight = yzbSolidDown
                thisOverobjClass.id = lst.Id.IntegerValue
                twallParam.Add(thisOverobjClass)

                Dim thisLevelAreaGraphy As New LevelAreaGraphy
                thisLevelAreaGraphy.areaGraphy = bottomFace
                thisLevelAreaGraphy.upheight = yzbSolidUp
                thisLevelAreaGraphy.downheight = yzbSolidDown
                thisLevelAreaGraphy.elem = lst
                returnList.Add(thisLevelAreaGraphy)
            Next
        End If
        ' Same steps using GetYZLSolid; here a missing bottom face is also skipped before the
        ' overlap test.
        If colCrossYZL IsNot Nothing AndAlso colCrossYZL.Count > 0 Then
            For Each lst As Element In colCrossYZL
                Dim yzqSolid = GetYZLSolid(lst)
                If yzqSolid Is Nothing Then Continue For
                Dim yzbSolidBox = yzqSolid.GetBoundingBox
                Dim yzbSolidUp As Integer = CInt((yzbSolidBox.Max.Z + yzbSolidBox.Transform.Origin.Z) * 304.8)
                Dim yzbSolidDown As Integer = CInt((yzbSolidBox.Min.Z + yzbSolidBox.Transform.Origin.Z) * 304.8)
                Dim myHeight As Integer = 0
                Dim crossed = IsCross(CInt(minHeight), CInt(maxHeight), yzbSolidUp, yzbSolidDown, myHeight)
                If crossed = False Then Continue For
                Dim bottomFace = CalcGeometry2D.GetSolidLowBottomFace(yzqSolid)
                If bottomFace Is Nothing Then Continue For
                If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, bottomFace) = False Then Continue For
                Dim thisOverobjClass As New OverObjClass
                thisOverobjClass.obj = bottomFace
                thisOverobjClass.upHeight = yzbSolidUp
                thisOverobjClass.downHeight = yzbSolidDown
                thisOverobjClass.id = lst.Id.IntegerValue
                twallParam.Add(thisOverobjClass)

                Dim thisLevelAreaGraphy As New LevelAreaGraphy
                thisLevelAreaGraphy.areaGraphy = bottomFace
                thisLevelAreaGraphy.upheight = yzbSolidUp
                thisLevelAreaGraphy.downheight = yzbSolidDown
                thisLevelAreaGraphy.elem = lst
                returnList.Add(thisLevelAreaGraphy)
            Next
        End If


        ' Footprints passed in are added last, after the plan and height filters, so they are
        ' returned even if they neither overlap the area nor cross the host. Each element is
        ' fetched again from m_doc by id, and they are not added to twallParam.
        If poleWallGirderAreaParam IsNot Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            For Each lst As OverObjClass In poleWallGirderAreaParam
                Dim thisLevelAreaGraphy As New LevelAreaGraphy
                thisLevelAreaGraphy.areaGraphy = lst.obj
                thisLevelAreaGraphy.upheight = lst.upHeight
                thisLevelAreaGraphy.downheight = lst.downHeight
                thisLevelAreaGraphy.elem = m_doc.GetElement(New ElementId(lst.id))
                returnList.Add(thisLevelAreaGraphy)
            Next
        End If
        Return returnList
    End Function


End Class
