' Computes the concrete quantities that the current pole element shares with neighbouring members.
' GetPoleWallVolume first calls GetLevelAreaGraphyWithWallAndpole to collect crossing walls and
' poles as LevelAreaGraphy items, and also hands back their OverObjClass copies through a ByRef
' collection. GetPoleBoardAverPly does the same for floors and girders through GetLevelAreaGraphy,
' then turns the volumes into an average thickness over the pole's plan area. Both methods group
' the items with OrderAreaGraphysByElevation and resolve overlaps within each group through
' GetOverObjWithoutRepeat. They use the class members curEle, m_doc and m_app as the current
' element and document.
Imports System.Math
Imports System.Windows.Forms.TreeListView
Imports Autodesk.Revit.DB
Imports CPTCalc.CalcWallNewClass2
Imports CPTCalc.EartheWorkClass
Imports CPTCalc.FormulaBaseClass
Imports Func.TreeListViewClass.MyTreeListViewExtender
Imports GraphicsMathLib
Imports GraphicsMathLib.OverlayClass
Imports Microsoft.VisualBasic.Collection
Imports Microsoft.VisualBasic
Imports CadLib
Imports CptLib
Imports ElevationLib.MemoryProperDataClass

Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy

#Region "计算柱工程量"

    ''' <summary>
    ''' Adds overlap area times crossing height into twallVol or poleVol, depending on the class
    ''' name found for each element, and records every counted element id in col3DCheckId.
    ''' </summary>
    Private Sub GetPoleWallVolume(ByVal poleinfo As PoleCalcInfo, ByVal colCrossPole As Collection, ByVal colCrossTwall As Collection, ByVal isUltra As Boolean, ByVal ultraCondition As Double, ByRef poleAndtwallParam As Collection, ByRef poleVol As Double, ByRef twallVol As Double, ByRef col3DCheckId As Collection)

        ' The outputs are reset before any early exit, so on empty input the caller always reads
        ' zero volumes.
        poleVol = 0 : twallVol = 0
        Dim colAreaGraphy As Collection
        ' The method returns early only when both the wall and the pole collections are empty; one
        ' non-empty collection is enough to continue.
        If (colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0) Then
            If (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) Then Return
        End If

        Dim poleupheight As Double = poleinfo.upHeight
        Dim poledownheight As Double = poleinfo.downHeight
        Dim areaGraphy As GraphicsBlock = poleinfo.areaObj
        ' In ultra mode the bottom of the pole is raised by ultraCondition. For example, up 3000,
        ' down 0 and ultraCondition 500 give a range of 500 to 3000; if up were 400, the method
        ' would exit with both volumes at zero.
        If isUltra Then
            If poleupheight <= poledownheight + ultraCondition Then Exit Sub
            poledownheight = poledownheight + ultraCondition
        End If

        ' Each name is added with itself as its key, so adding the same name twice would make
        ' Collection.Add throw.
        Dim colWallType As New Collection
        colWallType.Add(ChangeStrToWord(6850), ChangeStrToWord(6850))
        colWallType.Add(ChangeStrToWord(6860), ChangeStrToWord(6860))

        Dim colTwallType As New Collection
        colTwallType.Add(ChangeStrToWord(4468), ChangeStrToWord(4468))
        colTwallType.Add(ChangeStrToWord(4478), ChangeStrToWord(4478))

        ' The xs argument is passed as 1, which in the callee selects the GetWallAbsoluteUDHeight
        ' path for wall heights.
        colAreaGraphy = GetLevelAreaGraphyWithWallAndpole(poleinfo, 1, areaGraphy, colCrossPole, colCrossTwall, poleAndtwallParam)

        ' The result is a collection of collections, and each inner collection is resolved on its
        ' own below.
        Dim levelAraeGraphyOrder = OrderAreaGraphysByElevation(colAreaGraphy)

        If levelAraeGraphyOrder Is Nothing OrElse levelAraeGraphyOrder.Count <= 0 Then Exit Sub
        Dim overpole = New OverObjClass
        ' The pole's OverObjClass carries the heights after the ultra adjustment, cut to Integer,
        ' so the overlap test in GetOverObjWithoutRepeat uses the shortened range.
        overpole.obj = areaGraphy : overpole.upHeight = CInt(poleupheight) : overpole.downHeight = CInt(poledownheight) : overpole.id = curEle.Id.IntegerValue

        For Each levelareacollection As Collection In levelAraeGraphyOrder
            If levelareacollection.Count = 0 Then Continue For

            Dim overobjcollection = New Collection

            For Each levelareagraphy As LevelAreaGraphy In levelareacollection
                Dim overobj = New OverObjClass
                overobj.obj = levelareagraphy.areaGraphy
                overobj.upHeight = CInt(levelareagraphy.upheight)
                overobj.downHeight = CInt(levelareagraphy.downheight)
                overobj.id = levelareagraphy.elem.Id.IntegerValue
                overobjcollection.Add(overobj)
            Next

            Dim removeObjCollection As Collection : removeObjCollection = Nothing

            ' GetOverObjWithoutRepeat fills removeObjCollection through its ByRef argument; it
            ' stays Nothing when there is nothing to count, and the check below skips that level.
            GetOverObjWithoutRepeat(overpole, colWallType, colTwallType, overobjcollection, removeObjCollection)

            If removeObjCollection Is Nothing OrElse removeObjCollection.Count <= 0 Then Continue For

            For i = 1 To removeObjCollection.Count
                Dim calcWallinfo As OverObjClass = removeObjCollection(i)
                ' Entries without a usable element id are skipped, because the id is needed both
                ' to look up the element and as the key in col3DCheckId.
                If IsDBNull(calcWallinfo.id) OrElse calcWallinfo.id = Nothing OrElse calcWallinfo.id = 0 Then Continue For

                Dim crossheight As Integer = 0
                ' Only the part of the height that IsCross reports in crossheight is counted, so a
                ' wall from 0 to 3000 against a pole from 500 to 3000 adds its area times the
                ' crossing height IsCross returns.
                If Not IsCross(CInt(poleupheight), CInt(poledownheight), calcWallinfo.upHeight, calcWallinfo.downHeight, crossheight) Then Continue For

                ' The class name decides which output gets the volume; names in neither pair are
                ' still added to col3DCheckId but add no volume.
                Dim wallType As String = GetComponentClassName(m_doc.GetElement(New ElementId(calcWallinfo.id)), m_doc, ChangeStrToWord(4326))
                If wallType = ChangeStrToWord(4468) OrElse wallType = ChangeStrToWord(4478) Then
                    twallVol = twallVol + calcWallinfo.obj.CalcArea * crossheight
                ElseIf wallType = ChangeStrToWord(6850) OrElse wallType = ChangeStrToWord(6860) Then
                    poleVol = poleVol + calcWallinfo.obj.CalcArea * crossheight
                End If

                ' The key check stops a duplicate-key exception when the same element turns up on
                ' more than one level.
                If Not col3DCheckId.Contains(calcWallinfo.id.ToString) Then
                    col3DCheckId.Add(calcWallinfo.id, calcWallinfo.id.ToString)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns a LevelAreaGraphy for each wall or pole whose height range crosses the pole's range
    ''' and whose plan graphy overlaps areaGraphy according to IsOverGraphy1. The same elements are
    ''' returned as OverObjClass items in poleandtwallParam.
    ''' </summary>
    Private Function GetLevelAreaGraphyWithWallAndpole(ByVal poleinfo As PoleCalcInfo, ByVal xs As Double, ByVal areaGraphy As GraphicsBlock, ByVal colCrossPole As Collection, ByVal colCrossTwall As Collection, ByRef poleandtwallParam As Collection) As Collection
        Dim colAreaGraphy As New Collection
        ' poleandtwallParam is replaced with a new collection before the early return, so the
        ' caller never sees entries from an earlier call.
        poleandtwallParam = New Collection
        If (colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0) AndAlso (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) Then Return colAreaGraphy

        Dim poleupheight As Double = poleinfo.upHeight
        Dim poledownheight As Double = poleinfo.downHeight

        If colCrossTwall IsNot Nothing AndAlso colCrossTwall.Count <> 0 Then
            For Each wallelem As Element In colCrossTwall

                ' wallver is fixed at 1, so wall heights come from GetWallAbsoluteUDHeight.
                Dim wallver = 1
                ''参照模板墙算法

                If Not Abs(xs - 1) > 0.0001 OrElse Not Math.Abs(wallver - 1) < 0.0001 Then
                    Dim wallupheight As Integer = 0
                    Dim walldownheight As Integer = 0
                    If Math.Abs(wallver - 1) < 0.0001 Then
                        GetWallAbsoluteUDHeight(wallelem.Document, wallelem, wallupheight, walldownheight)
                    Else
                        Dim box As BoundingBoxXYZ = wallelem.BoundingBox(m_doc.GetElement(wallelem.OwnerViewId))
                        ' Revit internal lengths are in feet; multiplying by 304.8 gives
                        ' millimetres, the unit of the other heights here.
                        Dim wupheight = box.Max.Z * 304.8
                        Dim wdownheight = box.Min.Z * 304.8
                        wallupheight = CInt(wupheight)
                        walldownheight = CInt(wdownheight)
                    End If
                    ' Pole heights are cut to Integer before the test, so any fraction of a
                    ' millimetre is dropped.
                    Dim dupheight As Integer = CInt(poleupheight)
                    Dim ddownheight As Integer = CInt(poledownheight)
                    Dim ncrossheight As Integer = 0
                    If IsCross(dupheight, ddownheight, wallupheight, walldownheight, ncrossheight) Then
                        Dim wallareagraphy As GraphicsBlock = GetWallGraphy(wallelem)

                        ' The wall's graphy must exist and overlap the pole outline in plan; a
                        ' crossing in height alone is not enough.
                        If wallareagraphy IsNot Nothing AndAlso IsOverGraphy1(areaGraphy, wallareagraphy) Then
                            Dim overobj = New OverObjClass
                            overobj.obj = wallareagraphy
                            overobj.upHeight = CInt(wallupheight)
                            overobj.downHeight = CInt(walldownheight)
                            overobj.id = wallelem.Id.IntegerValue
                            poleandtwallParam.Add(overobj)
                            Dim areaGraphy1 As New LevelAreaGraphy
                            areaGraphy1.areaGraphy = wallareagraphy
                            areaGraphy1.upheight = CInt(wallupheight)
                            areaGraphy1.downheight = CInt(walldownheight)
                            areaGraphy1.elem = wallelem
                            colAreaGraphy.Add(areaGraphy1)
                        End If
                    End If
                    Continue For
                End If
            Next
        End If

        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count <> 0 Then
            For Each poleelem As Element In colCrossPole
                Dim polenewupheight = 0
                Dim poplenewdownheight = 0

                ' GetPoleAbsoluteUDHeight fills the two heights through ByRef arguments; they stay
                ' 0 if it sets nothing.
                GetPoleAbsoluteUDHeight(m_doc, poleelem, polenewupheight, poplenewdownheight)

                Dim dupheight As Integer = CInt(poleupheight)
                Dim ddownheight As Integer = CInt(poledownheight)
                Dim ncrossheight As Integer = 0
                If IsCross(dupheight, ddownheight, polenewupheight, poplenewdownheight, ncrossheight) Then
                    Dim polegraphy As GraphicsBlock = Nothing
                    ' GetComponentAreaGraphy returns the pole outline through its last ByRef
                    ' argument.
                    GetComponentAreaGraphy(m_doc, m_app, poleelem, polegraphy)

                    If IsOverGraphy1(areaGraphy, polegraphy) Then
                        Dim overobj = New OverObjClass
                        overobj.obj = polegraphy
                        overobj.upHeight = CInt(polenewupheight)
                        overobj.downHeight = CInt(poplenewdownheight)
                        overobj.id = poleelem.Id.IntegerValue
                        poleandtwallParam.Add(overobj)
                        Dim gelev As LevelAreaGraphy

                        gelev.areaGraphy = polegraphy
                        gelev.upheight = polenewupheight
                        gelev.downheight = poplenewdownheight
                        gelev.elem = poleelem
                        colAreaGraphy.Add(gelev)
                    End If
                End If
            Next
        End If

        Return colAreaGraphy
    End Function

    ''' <summary>
    ''' 获取板、梁、墙等构件计算柱纸之间板厚的传值
    ''' </summary>
    ''' <param name="poleInfo">柱构件信息</param>
    ''' <param name="colCrossFloor">柱所在的板集合</param>
    ''' <param name="colCrossGirder">柱所在的梁集合</param>
    Private Function GetPoleBoardAverPly(ByVal poleInfo As PoleCalcInfo, ByVal colCrossFloor As Collection, ByVal colCrossGirder As Collection, ByVal twallParam As Collection, ByVal isUltra As Boolean, ByVal ultraCondition As Double, ByRef boardVol As Double, ByRef girderVol As Double, ByRef onlyGirderPly As Double) As Double

        ' Works out boardVol and girderVol for the part of the pole that crosses floors and
        ' girders. It returns their sum divided by the pole area minus the area of the wall-type
        ' overlaps, and writes the girder-only share to onlyGirderPly.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then Return 0

        Dim boardPly As Double = 0

        boardVol = 0 : girderVol = 0
        Dim poleupheight As Double = poleInfo.upHeight
        Dim poledownheight As Double = poleInfo.downHeight
        ' As in GetPoleWallVolume, ultra mode shortens the pole from below, and a pole no taller
        ' than ultraCondition returns 0.
        If isUltra Then '柱极细算法，遵循梁墙类构件算法
            If poleupheight <= poledownheight + ultraCondition Then Return 0
            poledownheight = poledownheight + ultraCondition
        End If
        ' colBoardType holds the same four names that GetPoleWallVolume uses for walls and poles,
        ' and colGirderType holds the five girder names checked below.
        Dim colBoardType As New Collection
        colBoardType.Add(ChangeStrToWord(4468), ChangeStrToWord(4468))
        colBoardType.Add(ChangeStrToWord(4478), ChangeStrToWord(4478))
        colBoardType.Add(ChangeStrToWord(6850), ChangeStrToWord(6850))
        colBoardType.Add(ChangeStrToWord(6860), ChangeStrToWord(6860))

        Dim colGirderType As New Collection
        colGirderType.Add(ChangeStrToWord(3206), ChangeStrToWord(3206))
        colGirderType.Add(ChangeStrToWord(6780), ChangeStrToWord(6780))
        colGirderType.Add(ChangeStrToWord(6788), ChangeStrToWord(6788))
        colGirderType.Add(ChangeStrToWord(6798), ChangeStrToWord(6798))
        colGirderType.Add(ChangeStrToWord(6806), ChangeStrToWord(6806))

        Dim allboardArea As Double = 0
        Dim colWallToBoardAreaGraphy As Collection = Nothing

        ' GetLevelAreaGraphy also fills colWallToBoardAreaGraphy through its ByRef argument; those
        ' items are taken away from boardVol in the second pass.
        Dim tboardAndgirderAreaGraphy = GetLevelAreaGraphy(poleInfo, twallParam, colCrossFloor, colCrossGirder, colWallToBoardAreaGraphy)

        Dim levelAreaGraphyOrder As Collection = OrderAreaGraphysByElevation(tboardAndgirderAreaGraphy)

        If levelAreaGraphyOrder IsNot Nothing AndAlso levelAreaGraphyOrder.Count > 0 Then
            Dim overpole = New OverObjClass
            ' This OverObjClass for the pole is built the same way as in GetPoleWallVolume and
            ' keeps the ultra-adjusted range.
            overpole.obj = poleInfo.areaObj : overpole.upHeight = CInt(poleupheight) : overpole.downHeight = CInt(poledownheight) : overpole.id = curEle.Id.IntegerValue

            For Each levelareacollection As Collection In levelAreaGraphyOrder
                If levelareacollection.Count = 0 Then Continue For
                Dim overobjcollection = New Collection
                For Each levelareagraphy As LevelAreaGraphy In levelareacollection

                    Dim overobj = New OverObjClass
                    overobj.obj = levelareagraphy.areaGraphy
                    overobj.upHeight = CInt(levelareagraphy.upheight)
                    overobj.downHeight = CInt(levelareagraphy.downheight)
                    overobj.id = levelareagraphy.elem.Id.IntegerValue
                    overobjcollection.Add(overobj)
                Next
                Dim removeObjCollection As Collection = Nothing
                GetOverObjWithoutRepeat(overpole, colBoardType, colGirderType, overobjcollection, removeObjCollection)
                If removeObjCollection Is Nothing OrElse removeObjCollection.Count <= 0 Then Continue For
                For i = 1 To removeObjCollection.Count
                    Dim calcWallinfo As OverObjClass = removeObjCollection(i)
                    If IsDBNull(calcWallinfo.id) OrElse calcWallinfo.id = Nothing OrElse calcWallinfo.id = 0 Then Continue For

                    Dim crossheight As Integer = 0

                    If Not IsCross(CInt(poleupheight), CInt(poledownheight), calcWallinfo.upHeight, calcWallinfo.downHeight, crossheight) Then Continue For

                    Dim typename As String = GetComponentClassName(m_doc.GetElement(New ElementId(calcWallinfo.id)), m_doc, ChangeStrToWord(4326))
                    ' When the element's vertical range is more than 1000, the board's type
                    ' thickness replaces the crossing height. A board recorded from 1500 to 3000
                    ' (difference 1500) is therefore counted at its type thickness.
                    If typename = ChangeStrToWord(3796) Then
                        If Abs(calcWallinfo.upHeight - calcWallinfo.downHeight) > 1000 Then
                            crossheight = GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(calcWallinfo.id)))
                        End If

                        boardVol = boardVol + calcWallinfo.obj.CalcArea * crossheight
                    ElseIf typename = ChangeStrToWord(3206) OrElse typename = ChangeStrToWord(6780) OrElse typename = ChangeStrToWord(6788) OrElse typename = ChangeStrToWord(6798) OrElse typename = ChangeStrToWord(6806) Then
                        girderVol = girderVol + calcWallinfo.obj.CalcArea * crossheight
                    ElseIf typename = ChangeStrToWord(4468) OrElse typename = ChangeStrToWord(4478) Then
                        ' Each match adds to allboardArea, so it holds the summed area of
                        ' all such overlaps found.
                        allboardArea = allboardArea + calcWallinfo.obj.CalcArea
                    End If
                Next
            Next
        End If
        ' The second pass subtracts the volume of board items from the wall-to-board list, so
        ' board volume already held by walls is not counted twice.
        Dim levelWallToBoardOrder As Collection = OrderAreaGraphysByElevation(colWallToBoardAreaGraphy)
        If levelWallToBoardOrder IsNot Nothing AndAlso levelWallToBoardOrder.Count > 0 Then
            Dim overpole = New OverObjClass
            overpole.obj = poleInfo.areaObj : overpole.upHeight = CInt(poleupheight) : overpole.downHeight = CInt(poledownheight) : overpole.id = curEle.Id.IntegerValue
            For Each levelareacollection As Collection In levelWallToBoardOrder
                If levelareacollection.Count = 0 Then Continue For
                Dim overobjcollection = New Collection
                For Each levelareagraphy As LevelAreaGraphy In levelareacollection

                    Dim overobj = New OverObjClass
                    overobj.obj = levelareagraphy.areaGraphy
                    overobj.upHeight = CInt(levelareagraphy.upheight)
                    overobj.downHeight = CInt(levelareagraphy.downheight)
                    overobj.id = levelareagraphy.elem.Id.IntegerValue
                    overobjcollection.Add(overobj)
                Next
                Dim removeObjCollection As Collection = Nothing
                GetOverObjWithoutRepeat(overpole, colBoardType, colGirderType, overobjcollection, removeObjCollection)
                If removeObjCollection Is Nothing OrElse removeObjCollection.Count <= 0 Then Continue For
                For i = 1 To removeObjCollection.Count
                    Dim calcWallinfo As OverObjClass = removeObjCollection(i)
                    If IsDBNull(calcWallinfo.id) OrElse calcWallinfo.id = Nothing OrElse calcWallinfo.id = 0 Then Continue For

                    Dim typename As String = GetComponentClassName(m_doc.GetElement(New ElementId(calcWallinfo.id)), m_doc, ChangeStrToWord(4326))
                    ' In this pass only the class name from ChangeStrToWord(3796) counts; any
                    ' other element is skipped before the height test.
                    If typename <> ChangeStrToWord(3796) Then Continue For

                    Dim crossheight As Integer = 0
                    If Not IsCross(CInt(poleupheight), CInt(poledownheight), calcWallinfo.upHeight, calcWallinfo.downHeight, crossheight) Then Continue For

                    ' The 1000 threshold rule matches the first pass, so a subtraction uses the
                    ' same thickness as the matching addition.
                    If Abs(calcWallinfo.upHeight - calcWallinfo.downHeight) > 1000 Then
                        crossheight = GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(calcWallinfo.id)))
                    End If

                    boardVol = boardVol - calcWallinfo.obj.CalcArea * crossheight
                Next
            Next
        End If
        ' onlyGirderPly is written only when the remaining area is positive; otherwise it keeps
        ' whatever the caller passed in, and the return value stays 0.
        If poleInfo.areaObj IsNot Nothing Then
            Dim poleArea = poleInfo.areaObj.CalcArea
            If poleArea - allboardArea > 0 Then
                ' Example: pole area 400000, wall-type overlap area 100000, boardVol 36000000 and
                ' girderVol 0 give (36000000 + 0) / 300000 = 120.
                boardPly = (boardVol + girderVol) / (poleArea - allboardArea)
                onlyGirderPly = girderVol / (poleArea - allboardArea)
            End If
        End If
        Return boardPly
    End Function

#End Region
End Class
