' Measures how wall and pole geometry overlaps a room's faces and a board's bottom outline,
' producing areas and per-height length records. GetRoomIntersectArea walks each face of a room
' solid. Planar faces are flattened into 2D outlines and overlaid with intersecting pole and wall
' solids. Cylindrical faces use a separate solid intersection that is built once. The overlapped
' areas accumulate into the ByRef wall and pole totals and the touched element ids. GetLDMQJParam
' widens each crossing wall's location line by half its width, overlays it on its boundary
' graphic, builds one LDMQJParam record per wall and then folds records of equal height into
' merged totals; GetOverObj1Graphy1 overlays two graphics and appends the overlapping polylines
' and arcs to a caller array.
Imports Autodesk.Revit.DB
Imports CptLib
Imports GraphicsMathLib
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.LayerObjectClass
Imports Graphics2DLib.Graphics2D
Imports ElevationLib.MemoryProperDataClass
Imports System.Math

Partial Public Class RoomDecorateClass : Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Objs is appended to, never replaced: items already in it are kept, and if either input is
    ''' Nothing or Obj2 yields no path, Objs is left unchanged.
    ''' </summary>
    Public Shared Sub GetOverObj1Graphy1(ByVal CadObj As CADLib.CadCore, ByVal Obj1 As CADLib.GraphicsBlock, ByVal Obj2 As CADLib.GraphicsBlock, ByRef Objs() As CADLib.GraphicsBlock)
        If Obj1 Is Nothing Or Obj2 Is Nothing Then Exit Sub
        Dim rPath As System.Drawing.Drawing2D.GraphicsPath = Nothing
        ' Obj2 becomes a GraphicsPath, which GetOverLineArc uses together with both bounding
        ' rectangles and index collections to find the parts of Obj1 overlapping Obj2.
        GraphyTransPath(Obj2, rPath)
        If Not rPath Is Nothing Then
            Dim objs1() As CADLib.PolyLineBlock = Nothing
            Dim Arcs() As CADLib.ArcBlock = Nothing
            Dim Mbr1 As CADLib.MBRDoubleVar
            Dim colIdx1 As Microsoft.VisualBasic.Collection = Nothing
            ' GetMbrByAreaObj returns the bounding rectangle and fills an index collection for
            ' each block; both must exist before the overlay call that consumes them.
            Mbr1 = GetMbrByAreaObj(Obj1, colIdx1)
            Dim Mbr2 As CADLib.MBRDoubleVar
            Dim colIdx2 As Microsoft.VisualBasic.Collection = Nothing
            Mbr2 = GetMbrByAreaObj(Obj2, colIdx2)
            GetOverLineArc(Obj1, Mbr1, colIdx1, Obj2, Mbr2, colIdx2, rPath, objs1, Arcs, True)
            ' The path is disposed right after the overlay because nothing below uses it.
            rPath.Dispose()
            rPath = Nothing

            If Not objs1 Is Nothing Then
                Dim i As Integer = 0
                ' Each result grows Objs by one slot with ReDim Preserve, so polylines land first
                ' and then arcs, after any existing entries; e.g. 2 existing items plus 3
                ' polylines and 1 arc give a 6-element array.
                For i = 0 To objs1.Length - 1
                    If Objs Is Nothing Then
                        ReDim Objs(0)
                    Else
                        ReDim Preserve Objs(Objs.Length)
                    End If
                    Objs(Objs.Length - 1) = objs1(i)
                Next
            End If

            If Not Arcs Is Nothing Then
                Dim i As Integer = 0
                For i = 0 To Arcs.Length - 1
                    If Objs Is Nothing Then
                        ReDim Objs(0)
                    Else
                        ReDim Preserve Objs(Objs.Length)
                    End If
                    Objs(Objs.Length - 1) = Arcs(i)
                Next
            End If

        End If
    End Sub

    ''' <summary>
    ''' Overlap areas are added onto the wallArea and poleArea values passed in rather than
    ''' replacing them, and col3DCheckId only grows, so totals accumulate across calls that share
    ''' these variables.
    ''' </summary>
    Private Function GetRoomIntersectArea(ByVal curSolid As Solid, _
                                    ByVal colFace As List(Of Face), _
                                    ByVal colwall As Microsoft.VisualBasic.Collection, _
                                    ByRef wallArea As Double, _
                                    ByRef poleArea As Double, _
                                    ByVal colpole As Microsoft.VisualBasic.Collection, _
                                    ByRef col3DCheckId As Collection, _
                                    ByVal calcItem As String _
                                    )
        Dim errorSolid As Solid
        errorSolid = curSolid
        Dim errorInfo As Collection
        errorInfo = New Collection
        Dim intersectSolid As Collection
        intersectSolid = New Collection
        Dim colPoleSolid As List(Of CptLib.SolidInfo)
        colPoleSolid = New List(Of CptLib.SolidInfo)
        Dim colPoleSolidPlanar As List(Of CptLib.SolidInfo)
        colPoleSolidPlanar = New List(Of CptLib.SolidInfo)
        Dim colPoleSolidCylin As List(Of CptLib.SolidInfo)
        colPoleSolidCylin = New List(Of CptLib.SolidInfo)
        ' Pole and wall solids intersecting the room solid are gathered once up front for planar
        ' faces; the cylindrical lists stay empty until a cylindrical face is met.
        GetInterSolid(curSolid, colpole, colPoleSolid, colPoleSolidPlanar, errorInfo, False)

        Dim colWallSolid As List(Of CptLib.SolidInfo)
        Dim colWallSolidPlanar As List(Of CptLib.SolidInfo)
        Dim colWallSolidCylid As List(Of CptLib.SolidInfo)
        colWallSolid = New List(Of CptLib.SolidInfo)
        colWallSolidPlanar = New List(Of CptLib.SolidInfo)
        colWallSolidCylid = New List(Of CptLib.SolidInfo)
        GetInterSolid(curSolid, colwall, colWallSolid, colWallSolidPlanar, errorInfo, False)
        Dim initialized As Boolean = False

        ' These locals receive the face's relative axes from GetRelativeCoordinate and are reused
        ' for every face; pricttDouble and pricttDouble2 are not passed to that call, so xRef and
        ' yRef are set to 0 each time.
        Dim prictt As Line = Nothing
        Dim prictt2 As Line = Nothing
        Dim pricttXYZ As XYZ = Nothing
        Dim pricttXYZ2 As XYZ = Nothing
        Dim pricttXYZ3 As XYZ = Nothing
        Dim pricttDouble As Double = Nothing
        Dim pricttDouble2 As Double = Nothing
        Dim pricttString As String = "Default"
        Dim pricttAxisInformation As New MTJClass.AxisInformation
        For Each f As Face In colFace

            If TypeOf f Is PlanarFace Then
                Dim isPlanarUpDown As Boolean = False
                ' A face whose normal at UV (0.5, 0.5) has Z within PRECISION of +1 or -1 counts
                ' as horizontal; a planar face has one normal everywhere, so one sample suffices.
                If Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    isPlanarUpDown = True
                End If

                If CPTCalc.CalcGeometry3D.GetRelativeCoordinate(f, prictt, prictt2, pricttXYZ, pricttXYZ2, pricttXYZ3, pricttString) Then

                    pricttAxisInformation.axisX = prictt
                    pricttAxisInformation.axisY = prictt2
                    pricttAxisInformation.originPt = pricttXYZ
                    pricttAxisInformation.vectorX = pricttXYZ2
                    pricttAxisInformation.vectorY = pricttXYZ3
                    pricttAxisInformation.yRef = pricttDouble2
                    pricttAxisInformation.xRef = pricttDouble
                    pricttAxisInformation.xyzRef = pricttString

                    Dim arrCADFace() As CptLib.GraphicsWithHole = Nothing

                    ' Horizontal faces are flattened directly, while other faces are projected
                    ' into the local axes just built, so every outline ends up in a 2D plane for
                    ' the overlay.
                    If isPlanarUpDown Then
                        CPTCalc.CalcTransform.TransformFaceToAreaGraphy(f, arrCADFace)
                    Else
                        CPTCalc.CalcTransform.TransformFaceToAreaGraphy(f, pricttAxisInformation, arrCADFace)
                    End If

                    If Not arrCADFace Is Nothing Then
                        For Each cADFace As CptLib.GraphicsWithHole In arrCADFace
                            Dim ret2 As List(Of BasicOverObjClass1) = Nothing

                            ' Both calls write into the same ret2 list, tagging pole overlaps with
                            ' priority 10 and wall overlaps with 13; those tags later decide which
                            ' total each area goes to.
                            GetAreaGraphyParam(cADFace, f, isPlanarUpDown, colPoleSolidPlanar, colPoleSolid, pricttAxisInformation, 10, ret2)

                            GetAreaGraphyParam(cADFace, f, isPlanarUpDown, colWallSolid, pricttAxisInformation, 13, ret2)

                            ' A face outline with no pole or wall overlap contributes nothing and
                            ' is skipped.
                            If ret2 Is Nothing OrElse ret2.Count = 0 Then
                                Continue For
                            End If

                            ' The face outline itself enters the overlay with priority 0, and
                            ' GetModuleOverObj resolves it against the tagged overlaps into ret3.
                            Dim sdfhjsg As New BasicOverObjClass1 With {.priority = 0, .obj = cADFace}
                            Dim ret3 As List(Of BasicOverObjClass) = Nothing
                            GetModuleOverObj(sdfhjsg, ret2, ret3)
                            If ret3 Is Nothing OrElse ret3.Count = 0 Then
                                Continue For
                            End If


                            For Each basicOverObjClass3 As BasicOverObjClass In ret3
                                ' CalcArea is divided by 1000 twice, e.g. 2,500,000 becomes 2.5;
                                ' pieces whose priority is neither 10 nor 13 add no area, but
                                ' their ids are still recorded below.
                                Dim solidArea As Double = basicOverObjClass3.obj.CalcArea() / 1000.0 / 1000.0
                                Select Case basicOverObjClass3.priority
                                    Case 10
                                        poleArea += solidArea
                                    Case 13
                                        wallArea += solidArea
                                End Select
                                ' Ids are keyed by their string form, so an element touching
                                ' several faces is recorded once.
                                If Not col3DCheckId.Contains(basicOverObjClass3.id.ToString()) Then
                                    col3DCheckId.Add(basicOverObjClass3.id, basicOverObjClass3.id.ToString())
                                End If

                            Next

                        Next
                    End If
                End If

            ElseIf TypeOf f Is CylindricalFace Then
                ' The cylindrical intersection lists are built on the first cylindrical face only
                ' and reused for the rest; rooms without curved faces never build them.
                If Not initialized Then
                    colPoleSolidCylin = GetInterSolid(colpole, errorSolid, errorInfo, False)
                    colWallSolidCylid = GetInterSolid(colwall, errorSolid, errorInfo, False)


                    initialized = True
                End If
                poleArea += Me.GetNeedSubArea(f, colPoleSolidCylin, True)
                wallArea += Me.GetNeedSubArea(f, colWallSolidCylid, True)

            End If

        Next

        ' Errors gathered by every GetInterSolid call above are reported together under calcItem.
        AddErrorInfo(curEle, errorInfo, calcItem)
    End Function


    ''' <summary>
    ''' Returns the merged LDMQJParam records; when ldm has no bottom area object, an empty
    ''' Collection is returned straight away.
    ''' </summary>
    Private Function GetLDMQJParam( _
        ByVal doc As Document, _
        ByVal ldm As Element, _
        ByVal IsCalcLDM As Boolean, _
        ByVal RoomCurEle As Element, _
        ByVal colCrossWall As Dictionary(Of CADLib.GraphicsBlock, Microsoft.VisualBasic.Collection), _
        ByVal colCrossPole As Microsoft.VisualBasic.Collection, _
        ByVal FSHeightCondition As Double, _
        ByVal DedMcmPRECISION As Double, _
        ByRef colmaxQJ As Microsoft.VisualBasic.Collection, _
        ByRef colMinQj As Microsoft.VisualBasic.Collection _
        ) As Microsoft.VisualBasic.Collection

        Dim ColDownParam As Microsoft.VisualBasic.Collection
        ColDownParam = New Microsoft.VisualBasic.Collection
        Dim curArea As Object = GetBoardBottomAreaObj(ldm)
        If curArea Is Nothing Then Return ColDownParam

        ' Every record built below uses this single height, fsHeight less FSHeightCondition, e.g.
        ' 3000 - 100 gives 2900.
        Dim tmpMaxQj As Double = Me.fsHeight - FSHeightCondition
        Dim crossWallKeysEnumerator As Dictionary(Of CADLib.GraphicsBlock, Collection).KeyCollection
        ' A Dictionary's Keys and Values enumerate in the same order, so index curIndex pairs a
        ' boundary graphic with its collection of crossing elements.
        crossWallKeysEnumerator = colCrossWall.Keys

        Dim crossWallValuesEnumerator As Dictionary(Of CADLib.GraphicsBlock, Collection).ValueCollection
        crossWallValuesEnumerator = colCrossWall.Values


        ' Pole outlines are indexed by element id in a quadtree, so each wall only examines poles
        ' found near its boundary graphic.
        Dim polequadtree As New QuadTreeClass

        For Each e As Element In colCrossPole
            Dim pricttGraphy As CADLib.GraphicsBlock = Nothing
            GetComponentAreaGraphy(m_doc, m_app, e, pricttGraphy)
            If Not pricttGraphy Is Nothing Then
                polequadtree.InsertObj(e.Id.IntegerValue, pricttGraphy)
            End If
        Next


        For curIndex As Integer = 0 To crossWallValuesEnumerator.Count - 1
            If crossWallValuesEnumerator(curIndex).Count = 0 Then Continue For
            ' VB Collections are 1-based, hence 1 To Count; entries that are not a Wall are
            ' ignored.
            For lencounter As Integer = 1 To crossWallValuesEnumerator(curIndex).Count
                If TypeOf crossWallValuesEnumerator(curIndex)(lencounter) Is Wall Then
                    ' Wall width is in Revit's internal feet, and 304.8 converts it to
                    ' millimetres. For example, 0.5 ft gives 152.4, and half of that, rounded by
                    ' CInt to 76, is the offset that turns the location line into a wall-thick
                    ' outline.
                    Dim preLen As Double = CType(crossWallValuesEnumerator(curIndex)(lencounter), Wall).Width * 304.8
                    Dim wallGraphy As CADLib.GraphicsBlock = GetLocationGraphy(doc, doc.Application, crossWallValuesEnumerator(curIndex)(lencounter))
                    If Not wallGraphy Is Nothing Then
                        Dim wallAreaGraphy As CADLib.GraphicsBlock = GetAreaObj(wallGraphy, CInt(preLen / 2))
                        Dim tmparr As CADLib.GraphicsBlock() = Nothing
                        GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, crossWallKeysEnumerator(curIndex), wallAreaGraphy, tmparr)
                        ' When the overlay finds nothing and IsCalcLDM is False, the location
                        ' graphic itself becomes the only piece, so the wall still yields a
                        ' record; with IsCalcLDM True such a wall produces no record.
                        If tmparr Is Nothing AndAlso Not IsCalcLDM Then
                            If tmparr Is Nothing Then ReDim tmparr(0) Else ReDim Preserve tmparr(tmparr.Length)
                            tmparr(tmparr.Length - 1) = wallGraphy

                        End If


                        ' Past this test tmparr is never Nothing, since the IsCalcLDM False case
                        ' was filled just above.
                        If tmparr IsNot Nothing OrElse Not IsCalcLDM Then
                            Dim col As New Microsoft.VisualBasic.Collection

                            ' Poles are looked up by the boundary graphic's bounding rectangle,
                            ' not the wall's, and handed as elements to the column side-length
                            ' helper.
                            For Each il As Integer In polequadtree.GetIdListByMBR(crossWallKeysEnumerator(curIndex).DblMbr)
                                Dim d As Element = m_doc.GetElement(New ElementId(il))
                                col.Add(d)
                            Next

                            Dim QJ As Double = 0
                            Dim mcdLen As Double = 0
                            Dim mcdArea As Double = 0
                            Dim columnSideLen As Double = 0
                            Dim mcdFormula As String = String.Empty
                            Dim mcdSideArea As Double = 0
                            Dim mcdSideFormula As String = String.Empty
                            Dim onecolumnSideLen As Double = 0

                            Dim colPole3DCheckId As Collection
                            colPole3DCheckId = New Collection
                            Dim colMCD3DCheckId As Collection
                            colMCD3DCheckId = New Collection

                            For Each c As CADLib.GraphicsBlock In tmparr
                                ' A piece that is the location graphic itself counts the full
                                ' boundary graphic's length instead of its own, e.g. a 4000-long
                                ' boundary adds 4000 to QJ.
                                If c Is wallGraphy Then QJ += crossWallKeysEnumerator(curIndex).CalcLen Else QJ += c.CalcLen
                                columnSideLen += GetLDMColumnSideLen(col, ldm, CurGraphy, c, colPole3DCheckId)

                                ' Each piece of this wall goes to GetSubMCDArea along with the mcd
                                ' running values, the MCD id collection and the wall element.
                                GetSubMCDArea(ldm, RoomCurEle, IsCalcLDM, m_doc, m_app, tmpMaxQj, FSHeightCondition, mcdLen, DedMcmPRECISION, onecolumnSideLen, mcdArea, mcdFormula, mcdSideArea, mcdSideFormula, colMCD3DCheckId, c, crossWallValuesEnumerator(curIndex)(lencounter))


                            Next

                            Dim tmprcit As New LDMQJParam With {.height = tmpMaxQj, .len = QJ, .columnSideLen = columnSideLen, .mcdLen = mcdLen, .mcdArea = mcdArea, .elem = crossWallValuesEnumerator(curIndex)(lencounter), .colPole3DCheckId = colPole3DCheckId, .colMCD3DCheckId = colMCD3DCheckId, .mcdSideFormula = mcdSideFormula, .mcdSideArea = mcdSideArea}
                            ColDownParam.Add(tmprcit)
                        End If
                    End If
                End If

            Next
        Next

        ' Records are merged into tmp. Each record with a nonzero height or length absorbs every
        ' later record whose height differs from it by less than 1. Absorbed records are zeroed,
        ' so the outer loop skips them.
        Dim tmp As New Microsoft.VisualBasic.Collection
        If ColDownParam.Count > 0 Then
            Dim colDownCounter As Integer = ColDownParam.Count
            For counter As Integer = 1 To colDownCounter
                Dim tmprcit As New LDMQJParam
                Dim curMaxQj As Double = CType(ColDownParam(counter), LDMQJParam).height
                Dim QJ As Double = CType(ColDownParam(counter), LDMQJParam).len
                ' The merged length starts from this record's len and grows by each absorbed
                ' record's len.
                Dim onecolumnSideLen As Double = CType(ColDownParam(counter), LDMQJParam).len
                Dim mcdLen As Double = CType(ColDownParam(counter), LDMQJParam).mcdLen
                Dim mcdArea As Double = CType(ColDownParam(counter), LDMQJParam).mcdArea
                Dim mcdSideArea As Double = CType(ColDownParam(counter), LDMQJParam).mcdSideArea
                Dim mcdSideFormula As String = CType(ColDownParam(counter), LDMQJParam).mcdSideFormula
                Dim columnSideLen As Double = CType(ColDownParam(counter), LDMQJParam).columnSideLen
                Dim colPole3DCheckId As Collection = CType(ColDownParam(counter), LDMQJParam).colPole3DCheckId
                Dim colMCD3DCheckId As Collection = CType(ColDownParam(counter), LDMQJParam).colMCD3DCheckId
                If curMaxQj <> 0 Or QJ <> 0 Then

                    For innerCounter As Integer = counter + 1 To ColDownParam.Count
                        Dim tmpMaxQj2 As Double = CType(ColDownParam(innerCounter), LDMQJParam).height
                        Dim QJ2 As Double = CType(ColDownParam(innerCounter), LDMQJParam).len
                        If tmpMaxQj2 = 0 AndAlso QJ2 = 0 Then Continue For
                        ' Every record above carries the same tmpMaxQj, so each later record not
                        ' yet zeroed lies within tolerance, e.g. 2900 against 2900. All of them
                        ' therefore fold into the first qualifying record.
                        If Abs(curMaxQj - tmpMaxQj2) < 1 Then
                            onecolumnSideLen += QJ2
                            mcdLen += CType(ColDownParam(innerCounter), LDMQJParam).mcdLen
                            mcdArea += CType(ColDownParam(innerCounter), LDMQJParam).mcdArea
                            mcdSideArea += CType(ColDownParam(innerCounter), LDMQJParam).mcdSideArea
                            columnSideLen += CType(ColDownParam(innerCounter), LDMQJParam).columnSideLen
                            mcdSideFormula += CType(ColDownParam(innerCounter), LDMQJParam).mcdSideFormula
                            ColDownParam(innerCounter).height = 0
                            ColDownParam(innerCounter).len = 0
                            ' Id collections are merged by string key, so ids seen on several
                            ' walls appear once.
                            For Each i As Integer In CType(ColDownParam(innerCounter), LDMQJParam).colPole3DCheckId
                                If Not colPole3DCheckId.Contains(i.ToString()) Then
                                    colPole3DCheckId.Add(i, i.ToString())
                                End If
                            Next
                            For Each i As Integer In CType(ColDownParam(innerCounter), LDMQJParam).colMCD3DCheckId
                                If Not colMCD3DCheckId.Contains(i.ToString()) Then
                                    colMCD3DCheckId.Add(i, i.ToString())
                                End If
                            Next
                        End If
                    Next
                    tmprcit.height = curMaxQj
                    tmprcit.len = onecolumnSideLen
                    tmprcit.columnSideLen = columnSideLen
                    tmprcit.mcdLen = mcdLen
                    tmprcit.mcdArea = mcdArea
                    tmprcit.mcdSideArea = mcdSideArea
                    ' The fixed deduction description is prefixed once, followed by this record's
                    ' formula and then the absorbed records' formulas, concatenated with no
                    ' separator.
                    tmprcit.mcdSideFormula = "房间净尺寸 - 管点位线长 - 踢脚板线长 - 其他组件线扣减 - " & mcdSideFormula
                    tmprcit.colMCD3DCheckId = colMCD3DCheckId
                    tmprcit.colPole3DCheckId = colPole3DCheckId
                    tmp.Add(tmprcit)
                End If
            Next
        End If

        Return tmp
    End Function

End Class
