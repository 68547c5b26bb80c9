' Works out how the columns and structural walls that cross a girder affect its quantities.
' CalcPoleLen looks at columns from two sources, Revit elements and PoleCalcInfo records, that
' overlap the girder in elevation and plan. Each column either adds to a volume through its area
' overlap or adds to a length along the girder line. CalcPoleLen creates objParam and grows the
' PoleObj array with each column it keeps. SubstractTWallLen takes such a collection and array,
' appends the crossing structural walls to them, clips the girder line by every recorded area,
' removes repeats and sums the wall pieces into TWallLen.
#Region "Imports"
Imports System.Collections.ObjectModel
Imports System.Windows.Controls
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Visual
Imports Autodesk.Revit.UI
Imports AutoCADInterop
Imports CADLib
Imports CADShapeAdd
Imports CptLib
Imports CptLib.DataVersionTool
Imports ElevationLib
Imports GraphicsMathLib
Imports Interop
Imports NPOI.HSSF.UserModel
#End Region

Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy

#Region "计算柱长度和体积"

    ''' <summary>
    ''' Returns the girder centre-line length that lies inside columns which pass fully through the
    ''' girder's height range. Columns that end inside that range, or that the side lines do not
    ''' both cross, add overlap area times the height from IsCross to poleVol instead. poleVol is
    ''' only added to, never reset, so the caller must start it. col3DCheckId must be a live
    ''' collection, because it is never created here.
    ''' </summary>
    Private Function CalcPoleLen(ByVal girderinfo As GirderCalcInfo,
                           ByVal colCrossKQZ As Collection,
                           ByVal colCrossLFQPole As Collection,
                           ByRef poleVol As Double,
                           ByRef PoleObj() As GraphicsBlock,
                           ByRef objParam As Collection,
                             ByRef colPoleSolidElem As Collection,
                             ByRef col3DCheckId As Collection) As Double

        ' Both output collections are replaced before any early return, so even a 0 result gives
        ' the caller fresh, empty collections.
        objParam = New Collection
        colPoleSolidElem = New Collection

        Dim totalPoleLen As Integer = 0
        ' Returns 0 only when both column sources are empty or Nothing; one non-empty source is
        ' enough to go on.
        If colCrossKQZ Is Nothing OrElse colCrossKQZ.Count = 0 Then
            If colCrossLFQPole Is Nothing OrElse colCrossLFQPole.Count = 0 Then
                Return 0
            End If
        End If
        Dim GirderUpHeight As Integer = girderinfo.upHeight
        Dim GirderDownHeight As Integer = girderinfo.downHeight
        Dim lineObj As GraphicsBlock = girderinfo.lineObj
        If lineObj Is Nothing Then
            Return 0
        End If
        Dim areaObj As GraphicsBlock = girderinfo.areaObj
        Dim sideLine() As GraphicsBlock = girderinfo.sideLine

        ' The two side lines of the girder are needed for the inside-the-column test below.
        If sideLine Is Nothing OrElse sideLine.Length < 2 Then
            Return 0
        End If
        Dim lineobj1 As GraphicsBlock = sideLine(0)
        Dim lineobj2 As GraphicsBlock = sideLine(1)

        If Not (colCrossKQZ Is Nothing OrElse colCrossKQZ.Count = 0) Then
            For Each pole In colCrossKQZ
                Dim poleupHeight As Integer = 0
                Dim poledownHeight As Integer = 0
                ' The absolute top and bottom elevations are read from the element, because a
                ' Revit element carries no PoleCalcInfo heights.
                Call ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, poleupHeight, poledownHeight)

                Dim resHeight As Double = 0
                '柱的顶标高
                '柱的底标高
                If BaseGraphy.IsCross(poleupHeight, poledownHeight, GirderUpHeight, GirderDownHeight,
                                    resHeight) Then
                    Dim poleAreaObj As GraphicsBlock = Nothing
                    Call ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, pole, poleAreaObj)

                    If Not poleAreaObj Is Nothing Then
                        Dim len As Integer = 0  '该柱子与梁相交的长
                        Dim areas As Double = 0
                        Dim patterns() As GraphicsBlock = Nothing
                        ' Both side lines must lie over the column's plan area, meaning the
                        ' girder's full width is inside the column. Otherwise the proportional
                        ' branch below is used.
                        If OverlayClass.IsLineOverAreaGraphy(lineobj1, poleAreaObj) AndAlso
                           OverlayClass.IsLineOverAreaGraphy(lineobj2, poleAreaObj) Then '线在区域内
                            ' The test is strict. With girder 3000/2400, a column 2800/0 has its
                            ' top inside and goes to the volume branch. Columns 3600/0 or 3000/0
                            ' have no end strictly inside, so they go to the length branch.
                            If (poleupHeight < GirderUpHeight AndAlso poleupHeight > GirderDownHeight) _
                               OrElse (poledownHeight < GirderUpHeight AndAlso poledownHeight > GirderDownHeight) Then
                                '表示柱的任意端 
                                If areaObj Is Nothing Then
                                    Continue For
                                End If
                                ' patterns receives the pieces where the girder area and the
                                ' column area overlap.
                                Call OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, areaObj, poleAreaObj, patterns)

                                If patterns Is Nothing Then
                                    Continue For
                                End If

                                ' Each overlap piece's area times the height IsCross put in
                                ' resHeight gives its volume. For example, 0.16 × 600 adds 96.
                                For Each p As GraphicsBlock In patterns
                                    areas += p.CalcArea() * resHeight
                                Next
                                ' A zero result skips the column entirely, so it is never added to
                                ' PoleObj, objParam or the check ids.
                                If areas = 0 Then
                                    Continue For
                                End If
                                poleVol = poleVol + areas
                            Else

                                ' The column spans the girder's whole height, so the girder line
                                ' inside it is counted as length, not volume.
                                len = GetPoleLen(lineObj, poleAreaObj)
                                If len = 0 Then
                                    Continue For
                                End If
                                totalPoleLen = totalPoleLen + len
                            End If
                        Else

                            '比例法计算
                            If areaObj Is Nothing Then
                                Continue For
                            End If

                            ' This is the same area-times-height volume as above, used when the
                            ' girder is only partly inside the column in plan.
                            Call OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, areaObj, poleAreaObj, patterns)
                            If patterns Is Nothing Then
                                Continue For
                            End If
                            For Each p In patterns
                                areas += p.CalcArea() * resHeight
                            Next
                            If areas = 0 Then
                                Continue For
                            End If
                            poleVol = poleVol + areas
                        End If

                        ' The array grows by one per kept column. With Length 2, ReDim Preserve to
                        ' upper bound 2 gives three slots, and index 2 receives the new area.
                        If PoleObj Is Nothing Then
                            ReDim PoleObj(0)


                        Else
                            ReDim Preserve PoleObj(PoleObj.Length)

                        End If
                        PoleObj(PoleObj.Length - 1) = poleAreaObj

                        ' Records the column's area, id, column priority and elevations so
                        ' SubstractTWallLen can clip the girder line with it later.
                        Dim poleParam As New OverObjClass

                        poleParam.obj = poleAreaObj

                        poleParam.id = pole.Id.IntegerValue
                        poleParam.priority = WallPriority.柱

                        poleParam.upHeight = poleupHeight
                        poleParam.downHeight = poledownHeight
                        objParam.Add(poleParam)
                        colPoleSolidElem.Add(pole)

                        ' Collection.Add throws on a key that already exists, so the id is checked
                        ' first. The key is the id as text.
                        If Not col3DCheckId.Contains(pole.Id.IntegerValue.ToString) Then
                            col3DCheckId.Add(pole.Id.IntegerValue, pole.Id.IntegerValue.ToString)

                        End If
                    End If
                End If
            Next
        End If


        If Not (colCrossLFQPole Is Nothing OrElse colCrossLFQPole.Count = 0) Then
            ' Here heights and area come directly from the PoleCalcInfo record instead of being
            ' looked up from the document.
            For Each Pole As PoleCalcInfo In colCrossLFQPole
                Dim poleUpHeight As Integer = Pole.upHeight
                Dim poleDownHeight As Integer = Pole.downHeight
                Dim resHeight As Double = 0
                '柱的顶标高
                '柱的底标高
                If BaseGraphy.IsCross(poleUpHeight, poleDownHeight, GirderUpHeight, GirderDownHeight,
                                     resHeight) Then '标高相交的情况下
                    ' The classification into volume or length matches the element loop exactly.
                    Dim poleAreaObj As GraphicsBlock = Pole.areaObj
                    If Not poleAreaObj Is Nothing Then
                        Dim len As Integer = 0
                        Dim areas As Double = 0
                        Dim patterns() As GraphicsBlock = Nothing
                        If OverlayClass.IsLineOverAreaGraphy(lineobj1, poleAreaObj) AndAlso
                              OverlayClass.IsLineOverAreaGraphy(lineobj2, poleAreaObj) Then '线在区域内
                            If (poleUpHeight < GirderUpHeight AndAlso poleUpHeight > GirderDownHeight) _
                               OrElse (poleDownHeight < GirderUpHeight AndAlso poleDownHeight > GirderDownHeight) Then
                                '表示柱的任意端 
                                If areaObj Is Nothing Then
                                    Continue For
                                End If
                                Call OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, areaObj, poleAreaObj, patterns)

                                If patterns Is Nothing Then
                                    Continue For
                                End If

                                For Each p As GraphicsBlock In patterns
                                    areas += p.CalcArea() * resHeight
                                Next
                                If areas = 0 Then
                                    Continue For
                                End If
                                poleVol = poleVol + areas
                            Else

                                len = GetPoleLen(lineObj, poleAreaObj)
                                If len = 0 Then
                                    Continue For
                                End If
                                totalPoleLen = totalPoleLen + len
                            End If
                        Else

                            '比例法计算
                            If areaObj Is Nothing Then
                                Continue For
                            End If
                            Call OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, areaObj, poleAreaObj, patterns)
                            If patterns Is Nothing Then
                                Continue For
                            End If
                            For Each p In patterns
                                areas += p.CalcArea() * resHeight
                            Next
                            If areas = 0 Then
                                Continue For
                            End If
                            poleVol = poleVol + areas
                        End If

                        If PoleObj Is Nothing Then
                            ReDim PoleObj(0)


                        Else
                            ReDim Preserve PoleObj(PoleObj.Length)

                        End If
                        PoleObj(PoleObj.Length - 1) = poleAreaObj

                        ' Unlike the element loop, these entries take their id from curEle. They
                        ' are also not added to colPoleSolidElem or col3DCheckId.
                        Dim poleParam As New OverObjClass

                        poleParam.obj = poleAreaObj

                        poleParam.id = curEle.Id.IntegerValue
                        poleParam.priority = WallPriority.柱

                        poleParam.upHeight = poleUpHeight
                        poleParam.downHeight = poleDownHeight
                        objParam.Add(poleParam)


                    End If
                End If
            Next
        End If
        ' The total is an Integer sum of the length-branch results from both loops.
        Return totalPoleLen
    End Function
    '计算构件与柱子相交的长度
    Private Function GetPoleLen(ByVal lineGraphy As GraphicsBlock,
                                ByVal poleAreaGraphy As GraphicsBlock) As Integer
        ' Clips the line by the column area and returns the summed length of the pieces inside it,
        ' or 0 when there is no area or no overlap.
        If poleAreaGraphy Is Nothing Then
            Return 0
        End If
        Dim clen As Integer = 0
        Dim Overrs() As GraphicsBlock = Nothing
        Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, poleAreaGraphy, Overrs)
        If Overrs Is Nothing Then
            Return 0
        End If

        For Each obj As GraphicsBlock In Overrs
            ' Every overlap piece adds its length, so a line that crosses the area in two places
            ' counts both pieces.
            clen += obj.CalcLen()
        Next
        Return clen
    End Function
#End Region

#Region "计算梁长时需要减去构造的部分"
    ''' <summary>
    ''' Sets TWallLen to the length of the girder line covered by crossing structural walls, after
    ''' overlaps with the other recorded areas are resolved. Poleobjs and objParam are appended to,
    ''' not replaced, so column entries already in them take part in the overlap step.
    ''' </summary>
    Private Sub SubstractTWallLen(ByVal girderinfo As GirderCalcInfo,
                                  ByVal colCrossTwall As Collection,
                                  ByRef TWallLen As Integer,
                             ByRef Poleobjs() As GraphicsBlock,
        ByVal objParam As Collection,
        ByVal colEndCrossWall As Collection,
                                 ByRef colTwallSolidElem As Collection,
                             ByRef col3DCheckId As Collection)

        ' objParam is ByVal, so a collection created here stays local. Walls are added back to the
        ' caller only when the caller passed a real collection.
        If objParam Is Nothing Then objParam = New Collection

        If colTwallSolidElem Is Nothing Then colTwallSolidElem = New Collection
        ' TWallLen is reset, and the early return just below leaves it at 0 when no walls cross.
        TWallLen = 0
        If colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0 Then Return


        Dim GirderUpHeight As Integer = girderinfo.upHeight
        Dim GirderDownHeight As Integer = girderinfo.downHeight

        For Each twall As Element In colCrossTwall
            Dim twallUpHeight As Integer = 0
            Dim twallDownHeight As Integer = 0

            Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, twall, twallUpHeight, twallDownHeight)

            Dim resHeight As Integer = 0

            ' This checks that the wall's elevation range meets the girder's. The girder heights
            ' are passed first here, the reverse order from CalcPoleLen.
            If BaseGraphy.IsCross(GirderUpHeight, GirderDownHeight, twallUpHeight, twallDownHeight, resHeight) Then
                Dim line As GraphicsBlock = Nothing


                ' Walls without a midline are skipped and recorded nowhere.
                line = BaseGraphy.GetWallMidlineObj(twall)
                If Not line Is Nothing Then

                    Dim areaobj As GraphicsBlock = Nothing
                    ' A wall found in colEndCrossWall, keyed by its id as text, gets an extended
                    ' area. That area is built from its line graphic, the matching colEndCrossWall
                    ' entry and the areas already in Poleobjs. Any other wall uses its plain
                    ' outline.
                    If Not colEndCrossWall Is Nothing AndAlso colEndCrossWall.Count > 0 _
                        AndAlso colEndCrossWall.Contains(twall.Id.IntegerValue) Then
                        Dim tmp_LineGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app,
                                                                 twall)

                        areaobj = BaseGraphy.ConstructExtensionWallAreaObj(twall,
                                                               tmp_LineGraphy, colEndCrossWall(CStr(twall.Id.IntegerValue)), Poleobjs)
                    Else
                        areaobj = BaseGraphy.GetWallGraphy(twall)
                    End If
                    '先判断是否平行 如果存在平行，则判断墙是否是梁上一部分
                    If LayerObjectClass.IsParallelObj(girderinfo.lineObj, line) Then
                        ' A wall parallel to the girder is kept only if IsAnGirder accepts it,
                        ' given the wall's thickness and the girder's width. Walls that are not
                        ' parallel skip this test.
                        Dim twallply As Integer = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, twall)
                        If Not BaseGraphy.IsAnGirder(line, twallply, girderinfo.lineObj, girderinfo.width) Then
                            Continue For
                        End If

                    End If


                    ' The array grows the same way as in CalcPoleLen. The area is appended even
                    ' when it is Nothing.
                    If Poleobjs Is Nothing Then
                        ReDim Poleobjs(0)

                    Else
                        ReDim Preserve Poleobjs(Poleobjs.Length)

                    End If
                    Poleobjs(Poleobjs.Length - 1) = areaobj


                    ' Recording the wall with its own priority lets the summing step tell wall
                    ' pieces from column pieces.
                    Dim wallparam As New OverObjClass


                    wallparam.obj = areaobj
                    wallparam.id = twall.Id.IntegerValue
                    wallparam.priority = WallPriority.构造墙

                    wallparam.upHeight = twallUpHeight
                    wallparam.downHeight = twallDownHeight

                    objParam.Add(wallparam)

                    colTwallSolidElem.Add(twall)


                End If

            End If
        Next


        '获取相交的部分
        Dim colPoly As Collection = New Collection
        ' Each recorded area, column or wall, clips the girder line. Each resulting piece is
        ' stored with a copy of its owner's id, priority and elevations.
        If Not objParam Is Nothing AndAlso objParam.Count > 0 Then
            For Each p As OverObjClass In objParam
                If p.obj Is Nothing Then Continue For
                Dim oversPoly() As GraphicsBlock = Nothing
                Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderinfo.lineObj, p.obj, oversPoly)

                If Not oversPoly Is Nothing Then
                    For Each pp In oversPoly
                        Dim np As New OverObjClass
                        np.obj = pp
                        np.id = p.id
                        np.priority = p.priority
                        np.upHeight = p.upHeight
                        np.downHeight = p.downHeight
                        colPoly.Add(np)
                    Next
                End If
            Next
        End If

        '将相交的部分进行预处理，主要是解决重复对象的问题。
        Dim colRes As Collection = Nothing
        ' GetOrderObjParamWithoutRepeat decides which piece keeps a stretch of line that several
        ' areas cover. Column pieces are passed in so that this decision sees them.
        Call GetOrderObjParamWithoutRepeat(girderinfo.lineObj, colPoly, colRes)
        If colRes Is Nothing OrElse colRes.Count = 0 Then Return
        If Not colRes Is Nothing AndAlso colRes.Count > 0 Then
            ' Only the pieces that survived are summed, so a stretch already held by another entry
            ' does not add again.
            For i As Integer = 1 To colRes.Count

                Dim p As OverObjClass = DirectCast(colRes.Item(i), OverObjClass)
                ' Column pieces and entries with id 0 do not count toward the wall length.
                If IsDBNull(p.id) OrElse p.priority <> WallPriority.构造墙 OrElse p.id = 0 Then Continue For
                TWallLen += p.obj.CalcLen()
                ' The key is the id as text, and it is checked first because Collection.Add throws
                ' on a repeated key.
                If Not col3DCheckId.Contains(p.id) Then
                    col3DCheckId.Add(p.id, p.id.ToString)

                End If
            Next
        End If
    End Sub


#End Region
End Class
