' Computes quantities for the wall being processed: how much door, window and opening width sits
' near the wall's top or bottom heights, how long the pole outlines overlapping a cut outline are,
' how much volume certain elements take inside the wall solid, and how long the skirting runs
' along the wall. Each routine reads shared instance state (curEle, CurGraphy, upheight,
' downHeight, colQFGC, zcDownHeight, CGCondition, m_doc, m_app), which must be set before it is
' called. The 2D routines clip GraphicsBlock outlines against a cut outline. The 3D routines
' combine Revit solids by union, difference and intersection. Ids of elements used by the volume
' and skirting routines are added once each to col3DCheckId, keyed by the id string.
Option Strict Off
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Creation

Imports CadLib
Imports Graphics2DLib
Imports GraphicsMathLib
Imports RevitLib
Imports CptLib

Imports AdWindows
Imports System.Windows.Forms
Imports System.Collections.ObjectModel

Imports Visibility = Autodesk.Revit.DB.Visibility
Imports Level = Autodesk.Revit.DB.Level
Imports ElevationLib.MemoryProperDataClass
Imports CommonLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Clips each crossing door, window, opening or wall to cutObj and adds the clipped length to
    ''' the door or window total when the element's top is near upheight minus griderHeight, and to
    ''' bottomDoorWindowWidth when its bottom is near downHeight. The ByRef totals are added to and
    ''' never reset, so the caller chooses their starting values. Nothing or an empty collection
    ''' leaves them unchanged. The collection is 1-based.
    ''' </summary>
    Private Sub CalcGswDDDoorWindowArea(ByVal colCrossMCD As Collection, ByVal cutObj As GraphicsBlock, ByVal griderHeight As Integer, ByRef ddWindowWidth As Double, Optional ByRef ddDoorWidth As Integer = 0, Optional ByRef bottomDoorWindowWidth As Integer = 0)
        Dim pObj As GraphicsBlock = Nothing
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Exit Sub
        End If
        For index As Integer = 1 To colCrossMCD.Count
            Dim tempWall As Element = Nothing
            If TypeOf (colCrossMCD.Item(index)) Is FamilyInstance Then
                tempWall = CType(colCrossMCD.Item(index), FamilyInstance).Host
            ElseIf TypeOf (colCrossMCD.Item(index)) Is Opening Then
                tempWall = CType(colCrossMCD.Item(index), Opening).Host
            End If
            ' A FamilyInstance or Opening without a host is skipped, as is any item that is none
            ' of these types. A Wall is always kept.
            If tempWall Is Nothing AndAlso Not TypeOf (colCrossMCD.Item(index)) Is Wall Then
                Continue For
            End If
            Dim strClassName As String = GetComponentClassName(colCrossMCD.Item(index), m_doc)
            Dim pCoverObj As GraphicsBlock = Nothing
            If TypeOf (colCrossMCD.Item(index)) Is Wall Then
                ' Walls use their location outline, openings a hole outline and doors or windows a
                ' door-window outline. A Nothing outline skips the item.
                pObj = Graphics2D.GetLocationGraphy(m_doc, m_app, colCrossMCD.Item(index))
            ElseIf TypeOf (colCrossMCD.Item(index)) Is Opening Then
                pObj = BaseGraphy.ConstructHoleLocation(m_doc, colCrossMCD.Item(index))
            Else
                pObj = BaseGraphy.ConstructDoorWindowLocation(m_doc, colCrossMCD.Item(index))
            End If
            If pObj Is Nothing Then
                Continue For
            End If
            ' Items of class 台阶 or 平台 never get a covered part, so the following check skips them.
            If strClassName <> "台阶" AndAlso strClassName <> "平台" Then
                pCoverObj = LayerObjectClass.GetCrossPartObj(pObj, cutObj)
            End If
            If pCoverObj Is Nothing Then
                Continue For
            End If
            '获得门窗的底标高
            Dim sUDHeight As Integer = 0
            Dim sDownHeight As Integer = 0
            GetMCDRealUDHeight(m_doc, colCrossMCD.Item(index), sUDHeight, sDownHeight)
            Dim dsdrx As Double = 0
            ' Searches colQFGC for a beam (class 梁) whose first height is within 10 of the item's
            ' top and whose other height lies griderHeight below upheight within 1. Its outline
            ' must also be parallel to the item's outline. If one is found, dsdrx holds its
            ' overlap length with CurGraphy, and that length replaces the clipped length below.
            If Not colQFGC Is Nothing AndAlso colQFGC.Count > 0 Then
                For Each ele As Element In colQFGC
                    If GetComponentClassName(ele, m_doc) = "梁" Then
                        Dim tpTem As Integer = 0
                        Dim tpTem1 As Integer = 0
                        GetQFAbsoluteUDHeight(m_doc, m_app, ele, tpTem1, tpTem)
                        If Math.Abs(tpTem1 - sUDHeight) < 10 Then
                            Dim pOb As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, ele)
                            If LayerObjectClass.IsParallelObj(pOb, pObj) AndAlso Math.Abs(upheight - tpTem - griderHeight) < 1 Then
                                Dim d As Double = Me.GetTowObjDist(Me.CurGraphy, pOb)
                                Dim ptBase As PointDouble
                                ptBase = New PointDouble
                                Dim ptEnd As PointDouble
                                ptEnd = New PointDouble
                                Me.CurGraphy.GetBegEndPoint(ptBase, ptEnd)
                                ' Before measuring its overlap with CurGraphy, the beam outline is
                                ' moved by its distance d from CurGraphy, with CurGraphy's start
                                ' point as the base.
                                dsdrx = LayerObjectClass.GetCrossPartLen(LayerObjectClass.GetMoveObj(pOb, d, ptBase), Me.CurGraphy)

                                ' Only the first matching beam is used.
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
            '上槽口
            If upheight - sUDHeight - griderHeight < 200 Then
                ' Reached when upheight - sUDHeight - griderHeight < 200, which includes negative
                ' values. For example, upheight 3000, griderHeight 500 and top 2400 give 100, so
                ' the item counts. Class 门 adds to the door total and every other class to the
                ' window total.
                If strClassName = "门" Then
                    If dsdrx > 0 Then
                        ddDoorWidth = ddDoorWidth + dsdrx
                    Else
                        ddDoorWidth = ddDoorWidth + pCoverObj.CalcLen()
                    End If
                Else
                    If dsdrx > 0 Then
                        ddWindowWidth = ddWindowWidth + dsdrx
                    Else
                        ddWindowWidth = ddWindowWidth + pCoverObj.CalcLen()
                    End If
                End If
            End If
            '下槽口
            If Math.Abs(downHeight - sDownHeight) < 200 Then
                ' The bottom total takes the clipped length whatever the class or beam match, when
                ' the bottom lies within 200 of downHeight on either side.
                bottomDoorWindowWidth = bottomDoorWindowWidth + pCoverObj.CalcLen()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sums the lengths by which pole plan outlines overlap cutObj, for poles whose height range
    ''' crosses the wall's range from downHeight to upheight. Poles that Judgement.IsGZZMYC accepts
    ''' are left out. Returns 0 for Nothing or an empty collection.
    ''' </summary>
    Private Function CalcGSWPoleLen(ByVal colCrossPole As Collection, ByVal cutObj As GraphicsBlock) As Double
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            Return 0
        End If
        Dim retLen As Double = 0
        GetWallSideParallelMidLine(curEle, False)
        Dim wallWidth As Double = 0
        If TypeOf (curEle) Is Wall Then
            wallWidth = CType(curEle, Wall).Width
        End If
        For Each poleEle As Element In colCrossPole
            Dim downHeightTem As Integer = 0
            Dim upheightTem As Integer = 0
            GetPoleAbsoluteUDHeight(m_doc, poleEle, downHeightTem, upheightTem)
            Dim pTest As Integer = 0
            Dim b As Boolean = Me.IsCross(upheight, downHeight, downHeightTem, upheightTem, pTest)
            If Not b Then
                Continue For
            End If
            Dim tpLen As Double = 0
            Dim pCross() As GraphicsBlock = Nothing
            Dim rectObj As GraphicsBlock = Nothing
            b = GetComponentAreaGraphy(m_doc, m_app, poleEle, rectObj)
            ' Poles with no area outline, or with an outline whose area is not positive, are
            ' skipped before the overlay.
            If Not b OrElse rectObj Is Nothing OrElse rectObj.CalcArea <= 0 Then
                Continue For
            End If
            ' pCross receives the pieces where cutObj and the pole outline overlap, and their
            ' lengths are summed. For example, pieces of 240 and 120 give a tpLen of 360.
            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, cutObj, rectObj, pCross)
            If Not pCross Is Nothing Then
                For Each pTemp As GraphicsBlock In pCross
                    tpLen = tpLen + pTemp.CalcLen()
                Next
            End If
            Dim ju As New Judgement
            ' A pole's tpLen is computed first and then dropped from retLen if IsGZZMYC accepts
            ' the pole.
            Dim isGzzmyc As Boolean = ju.IsGZZMYC(m_doc, poleEle, rectObj)
            If Not isGzzmyc Then
                retLen = retLen + tpLen
            End If

        Next
        Return retLen
    End Function
    ''' <summary>
    ''' Makes one solid from curEle and, when isUltra is set, cuts it at zcDownHeight + CGCondition.
    ''' It then subtracts each girder and then each board. Finally it sums, in cubic millimetres,
    ''' the volume each solid of each colCrossGZZMYC element shares with what remains. col3DCheckId
    ''' must not be Nothing.
    ''' </summary>
    Private Function CalcGZZMYCVol(ByVal colCrossGZZMYC As Collection, ByVal isUltra As Boolean, ByVal colCrossBoard As Collection, ByVal colCrossGirder As Collection, ByRef col3DCheckId As Collection) As Double
        If colCrossGZZMYC Is Nothing OrElse colCrossGZZMYC.Count = 0 Then
            Return 0
        End If
        Dim wallSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        If isUltra Then
            ' Heights are in millimetres and Revit works in feet, so they are divided by 304.8.
            ' For example, 3048 becomes 10.
            Dim zcHeight As Double = (zcDownHeight + CGCondition) / 304.8
            Dim plane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, zcHeight))
            ' CutWithHalfSpace keeps the part on the side the +Z normal points to, so only the
            ' wall above zcHeight is kept.
            wallSolid = BooleanOperationsUtils.CutWithHalfSpace(wallSolid, plane)
        End If
        If wallSolid Is Nothing Then
            Return 0
        End If
        Dim retTj As Double = 0
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 Then
            For Each ele As Element In colCrossGirder
                Dim solidArr() As Solid = CalcGeometry3D.GetSolids(ele, False, ViewDetailLevel.Fine)
                If solidArr Is Nothing Then
                    Continue For
                End If
                Dim solid As Solid = Intersect.GetUnionSolid(solidArr)

                ' If the difference returns Nothing, the previous wall solid is kept rather than
                ' replaced by Nothing.
                Dim solid2 As Solid = Intersect.GetDifferenceSolid(wallSolid, solid)
                If Not solid2 Is Nothing Then
                    wallSolid = solid2
                End If
            Next
        End If
        If Not colCrossBoard Is Nothing AndAlso colCrossBoard.Count <> 0 Then
            For Each board As Element In colCrossBoard
                Dim solidArr() As Solid = CalcGeometry3D.GetSolids(board, False, ViewDetailLevel.Fine)
                If solidArr Is Nothing Then
                    Continue For
                End If
                Dim solid As Solid = Intersect.GetUnionSolid(solidArr)

                Dim solid2 As Solid = Intersect.GetDifferenceSolid(wallSolid, solid)
                If Not solid2 Is Nothing Then
                    wallSolid = solid2
                End If
            Next
        End If
        For Each ele As Element In colCrossGZZMYC
            Dim solidArr() As Solid = CalcGeometry3D.GetSolids(ele, False, ViewDetailLevel.Fine)
            If solidArr Is Nothing Then
                Continue For
            End If
            ' Each solid of an element is intersected on its own, so the volumes of several
            ' intersecting solids of one element all add to retTj.
            For Each solid As Solid In solidArr
                Dim newSolid As Solid = Intersect.GetIntersectSolid(wallSolid, solid)
                If newSolid Is Nothing Then
                    Continue For
                End If
                ' Volume is in cubic feet, and multiplying by 304.8 three times gives cubic
                ' millimetres. For example, 1 cubic foot becomes 28,316,846.592.
                retTj = retTj + newSolid.Volume * 304.8 * 304.8 * 304.8
                ' Collection.Add throws on a duplicate key, so the Contains check is needed when
                ' several solids of one element intersect.
                If Not col3DCheckId.Contains(CStr(ele.Id.IntegerValue)) Then
                    col3DCheckId.Add(ele.Id.IntegerValue, CStr(ele.Id.IntegerValue))
                End If
            Next

        Next
        Return retTj
    End Function
    ''' <summary>
    ''' Works like the other overload, but takes the wall solid from the caller instead of building
    ''' it from curEle. After girders and boards it also subtracts each door, window or opening
    ''' solid from GetMCDSolid. Reassigning the ByVal wallSolid does not change the caller's
    ''' variable.
    ''' </summary>
    Private Function CalcGZZMYCVol(ByVal wallSolid As Solid, ByVal colCrossGZZMYC As Collection, ByVal isUltra As Boolean, ByVal colCrossBoard As Collection, ByVal colCrossGirder As Collection, ByVal colCrossMCD As Collection, ByRef col3DCheckId As Collection) As Double
        If colCrossGZZMYC Is Nothing OrElse colCrossGZZMYC.Count = 0 Then
            Return 0
        End If

        If isUltra Then
            Dim zcHeight As Double = (zcDownHeight + CGCondition) / 304.8
            Dim plane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, zcHeight))
            wallSolid = BooleanOperationsUtils.CutWithHalfSpace(wallSolid, plane)
        End If
        If wallSolid Is Nothing Then
            Return 0
        End If
        Dim retTj As Double = 0
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 Then
            For Each ele As Element In colCrossGirder
                Dim solidArr() As Solid = CalcGeometry3D.GetSolids(ele, False, ViewDetailLevel.Fine)
                If solidArr Is Nothing Then
                    Continue For
                End If
                Dim solid As Solid = Intersect.GetUnionSolid(solidArr)

                Dim solid2 As Solid = Intersect.GetDifferenceSolid(wallSolid, solid)
                If Not solid2 Is Nothing Then
                    wallSolid = solid2
                End If
            Next
        End If
        If Not colCrossBoard Is Nothing AndAlso colCrossBoard.Count <> 0 Then
            For Each board As Element In colCrossBoard
                Dim solidArr() As Solid = CalcGeometry3D.GetSolids(board, False, ViewDetailLevel.Fine)
                If solidArr Is Nothing Then
                    Continue For
                End If
                Dim solid As Solid = Intersect.GetUnionSolid(solidArr)

                Dim solid2 As Solid = Intersect.GetDifferenceSolid(wallSolid, solid)
                If Not solid2 Is Nothing Then
                    wallSolid = solid2
                End If
            Next
        End If
        If Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count <> 0 Then
            For Each board As Element In colCrossMCD
                Dim tpPl As Autodesk.Revit.DB.Plane = Nothing
                Dim mcdBody As Solid = BaseGraphy.GetMCDSolid(board, tpPl)
                ' As with girders and boards, a Nothing difference keeps the previous solid.
                Dim tpBody As Solid = Intersect.GetDifferenceSolid(wallSolid, mcdBody)
                If Not tpBody Is Nothing Then
                    wallSolid = tpBody
                End If
            Next
        End If
        For Each ele As Element In colCrossGZZMYC
            Dim solidArr() As Solid = CalcGeometry3D.GetSolids(ele, False, ViewDetailLevel.Fine)
            If solidArr Is Nothing Then
                Continue For
            End If
            For Each solid As Solid In solidArr
                Dim newSolid As Solid = Intersect.GetIntersectSolid(wallSolid, solid)
                If newSolid Is Nothing Then
                    Continue For
                End If
                retTj = retTj + newSolid.Volume * 304.8 * 304.8 * 304.8
                If Not col3DCheckId.Contains(CStr(ele.Id.IntegerValue)) Then
                    col3DCheckId.Add(ele.Id.IntegerValue, CStr(ele.Id.IntegerValue))
                End If
            Next

        Next
        Return retTj
    End Function
    ''' <summary>
    ''' For skirting elements (class 踢脚线) whose height range crosses the wall's, overlays each one's
    ''' top outline on CurGraphy. It then sums the overlap lengths, minus any part already shared
    ''' with outlines in hjdObjs from earlier elements or calls. Each element that gets this far is
    ''' appended to hjdObjs and recorded in colHjdAreaObj, which is created if Nothing. Its id is
    ''' added to col3DCheckId. Returns an Integer total.
    ''' </summary>
    Private Function CalcHJDLen(ByVal colCrossHJD As Collection, ByVal wall As Element, ByRef hjdObjs() As GraphicsBlock, ByRef colHjdAreaObj As Collection, ByRef col3DCheckId As Collection) As Integer
        '踢脚线
        If colCrossHJD Is Nothing OrElse colCrossHJD.Count = 0 Then
            Return 0
        End If
        Dim hjdLen As Integer = 0
        Dim hjdBaseCurve As GraphicsBlock = BaseGraphy.GetWallGraphy(wall)
        Dim wallUpHeight As Double = 0
        Dim wallDownHeight As Double = 0
        GetWallAbsoluteUDHeight(wall.Document, wall, wallUpHeight, wallDownHeight)
        If colHjdAreaObj Is Nothing Then
            colHjdAreaObj = New Collection
        End If
        Dim uph As Double = 0.0
        Dim dnh As Double = 0.0
        For Each hjdEle As Element In colCrossHJD
            Dim name As String = GetComponentClassName(hjdEle, m_doc)
            If name <> "踢脚线" Then
                Continue For
            End If
            ' Filled regions take the wall's top and bottom heights. Other elements take the
            ' heights from GetComponentElevation.
            If TypeOf hjdEle Is FilledRegion Then
                uph = wallUpHeight
                dnh = wallDownHeight
            Else
                GetComponentElevation(m_doc, hjdEle, uph, dnh)
            End If
            ' Under Option Strict Off these Double heights become Integer by rounding to the
            ' nearest value, with ties going to even, before IsCross compares them.
            Dim dUpHeight As Integer = uph
            Dim dDnHeight As Integer = dnh
            Dim wUpHeight As Integer = wallUpHeight
            Dim wDnHeight As Integer = wallDownHeight
            Dim pTemp1 As Integer = 0
            Dim iscross As Boolean = Me.IsCross(dUpHeight, dDnHeight, wUpHeight, wDnHeight, pTemp1)
            If Not iscross Then
                Continue For

            End If
            Dim tpLen As Integer = 0
            Dim pCross() As GraphicsBlock = Nothing
            Dim cartObj As GraphicsBlock = Nothing
            cartObj = BaseGraphy.GetUpGraphy(m_doc, m_app, hjdEle)
            If cartObj Is Nothing Then
                Continue For
            End If
            ' Other elements must lie fully inside the wall's own outline hjdBaseCurve. Filled
            ' regions are overlaid without that test.
            If TypeOf (hjdEle) Is FilledRegion OrElse LayerObjectClass.IsFullContain(hjdBaseCurve, cartObj) Then
                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, cartObj, pCross)
            Else
                Continue For
            End If
            If pCross Is Nothing Then
                Continue For

            End If
            For Each obj As GraphicsBlock In pCross
                '是否和已算落地灰过的冲突
                Dim i As Integer = 0
                Dim hjdtp As Double = 0
                If Not hjdObjs Is Nothing Then
                    ' A stored outline that fully contains obj ends the loop early with i below
                    ' the array length, and the check after the loop then skips the piece.
                    ' Otherwise each partial overlap adds to hjdtp the distance computed from the
                    ' four values LineArea puts in tpCol.
                    For i = 0 To hjdObjs.Length - 1
                        If LayerObjectClass.IsFullContain(hjdObjs(i), obj) Then
                            Exit For
                        Else
                            Dim tpCol As New Collection
                            Dim iCount As Integer = ComponentMath.LineArea(obj, hjdObjs(i), tpCol)
                            If iCount <> 0 Then
                                hjdtp = hjdtp + CadLib.MathClass.CalcDistance(tpCol.Item(1), tpCol.Item(2), tpCol.Item(3), tpCol.Item(4))
                            End If
                        End If
                    Next
                    If i < hjdObjs.Length Then
                        Continue For
                    End If
                End If
                ' For example, a piece of 1200 that shares 300 with stored outlines adds 900. If
                ' the shared length reaches the piece length, nothing is added. tpLen is an
                ' Integer, so each addition is rounded.
                If obj.CalcLen() - hjdtp > 0 Then
                    tpLen = tpLen + (obj.CalcLen() - hjdtp)
                End If

            Next
            '能正常到这里表示，是个新的落地灰，先加到数组中，以备后面检查

            hjdLen = hjdLen + tpLen
            '保存落地灰数组，以备后续检查其他落地灰
            If hjdObjs Is Nothing Then
                ' The array grows by one slot each time. It stores the element's whole top
                ' outline, not just the clipped pieces, even when tpLen is 0.
                ReDim hjdObjs(0)
            Else
                ReDim Preserve hjdObjs(hjdObjs.Length)
            End If
            hjdObjs(hjdObjs.Length - 1) = cartObj
            Dim pHjdArea As New OverObjClass
            pHjdArea.obj = cartObj
            pHjdArea.id = hjdEle.Id.IntegerValue
            pHjdArea.upHeight = uph
            pHjdArea.downHeight = dnh
            colHjdAreaObj.Add(pHjdArea)
            ' The check keeps Collection.Add from throwing on a key that an earlier call already
            ' added.
            If Not col3DCheckId.Contains(CStr(hjdEle.Id.IntegerValue)) Then
                col3DCheckId.Add(hjdEle.Id.IntegerValue, CStr(hjdEle.Id.IntegerValue))
            End If
        Next
        Return hjdLen
    End Function
End Class
