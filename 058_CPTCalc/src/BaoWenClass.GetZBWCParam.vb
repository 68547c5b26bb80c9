' For each wall in the list, measures the part of an insulation-layer graphic that lies along that
' wall and writes the results into caller-supplied arrays at the wall's index, so each array must
' hold at least wallList.Count entries. Wall heights are read once from curEle before the loop. A
' graphic parallel to the wall's line is shifted onto the nearest side line, and its overlap
' drives the window, door, opening, pole, wall and girder deductions. Any other graphic is
' measured against the wall's non-parallel side lines, and its deductions are set to zero. The
' geometry used for each wall is stored in colWallParam under that wall's Id.
Imports System.Math
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports CADLib
Imports ElevationLib.MemoryProperDataClass
Imports Autodesk.Revit.DB.Architecture
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib
Imports ExcelFramework.ExcelFunction
Imports CptLib
Imports CommonLib
Imports ProjectXmlAndImge
Imports RevitGeometryLib
Imports ElevationLib
Imports ComponentLib
Imports CADLib.CommonProcessClass
Imports LockClass
Imports System.Collections.ObjectModel


Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase
#Region "柱、独立梁保温层面积计算"
    ''' <summary>
    ''' 获得柱、独立梁保温层工程量;
    ''' </summary>
    ''' <param name="baowenGraphy"></param>
    ''' <param name="wallList"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Sub GetZBWCParam(ByVal baowenGraphy As CADLib.GraphicsBlock, ByVal wallList As List(Of Autodesk.Revit.DB.Wall), _
    ByRef QM3DCheckIdClass As QM3DCheckIdClass, ByRef WallHeight() As Double, _
    ByRef len() As Double, ByRef boardPly() As Double, _
    ByRef windowsPapram As Collection, ByRef WindowArea() As Double, ByRef DoorWidth() As Double, _
    ByRef doorParam As Collection, ByRef DoorArea() As Double, ByRef girderArea() As Double, ByRef girderAreaWithoutPole() As Double, ByRef PoleLen() As Double,
    ByRef TWallLen() As Double, ByRef QWallLen() As Double,
    ByRef GirderHeights() As Double, ByRef polePartLen() As Double, ByRef DoorAreaFormula As String, _
    ByRef WindowAreaFormula As String, ByRef mlcAreaFormula As String, ByRef girderOutFormula As String, ByRef girderOutFormulaWithoutPole As String, ByRef colWallParam As Collection, ByRef mlcParam As Collection)
        ' Both collections are recreated on every call, so results from a previous call are
        ' dropped; CalcMLCArea1 then adds to mlcParam for every wall.
        colWallParam = New Collection
        mlcParam = New Collection
        Dim mlcMinLen As Double = 0
        ' Heights are read before the empty-list check, so lineDecoUpheight and lineDecoDownheight
        ' are set even when no wall is processed.
        Call GetWallAbsoluteUDHeight(m_doc, curEle, lineDecoUpheight, lineDecoDownheight)
        If wallList Is Nothing OrElse wallList.Count < 1 Then
            Exit Sub
        End If
        '==================================================
        '获取柱保温层
        For i As Integer = 0 To wallList.Count - 1 Step 1
            ' For each wall that reaches the final Add, colPart ends with three entries: the moved
            ' location line, calcObj, and either the non-parallel overlap or Nothing.
            Dim colPart As New Collection
            Dim wall As Wall = wallList(i)
            ' A null wall leaves its array slots as the caller supplied them and gets no
            ' colWallParam entry.
            If wall Is Nothing Then
                Continue For
            End If
            Dim backGroundPartObj As GraphicsBlock = Nothing
            Dim calcObj As GraphicsBlock = Nothing
            Dim lineObj As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, wall)
            Dim extensionLine As GraphicsBlock = Nothing
            Dim wallSideMidLine As GraphicsBlock = Nothing
            Dim wallSideMidLineArray() As GraphicsBlock = GetWallSideParallelMidLine(wall, True)
            ' Start value 2147483647, so any side line closer than that replaces it and the
            ' closest one is kept.
            Dim minDis As Double = 2 ^ 31 - 1
            If Not wallSideMidLineArray Is Nothing Then
                For Each wallSideLine As GraphicsBlock In wallSideMidLineArray
                    Dim tempDis As Double = Abs(GetTwoObjDist(baowenGraphy, wallSideLine))
                    If tempDis < minDis Then
                        wallSideMidLine = wallSideLine
                        minDis = tempDis
                    End If
                Next
            End If
            ' calcObj is only assigned inside this branch; for a non-parallel graphic it stays
            ' Nothing and the branch further down is taken.
            If IsParallelObj(baowenGraphy, lineObj) Then   '平行墙面，立帮计算
                extensionLine = wallSideMidLine
                If extensionLine Is Nothing Then Continue For
                If TypeOf (baowenGraphy) Is PolyLineBlock Then
                    extensionLine = GetWallExtensionSideLine(wall, extensionLine, colWallLB)
                End If
                Dim backgroundPnt As PointDouble = New PointDouble
                Dim endPnt As PointDouble = New PointDouble
                extensionLine.GetBegEndPoint(backgroundPnt, endPnt)
                ' The graphic is moved using minDis and the start point of the extension line, and
                ' its overlap with that line becomes calcObj.
                Dim moveLine As GraphicsBlock = GetMoveObj(baowenGraphy, minDis, backgroundPnt)
                calcObj = GetCrossPartObj(extensionLine, moveLine)
                ' With no overlap the wall is skipped entirely, with no WallHeight value and no
                ' colWallParam entry.
                If calcObj Is Nothing Then Continue For
            End If
            backGroundPartObj = GetDecorateMoveToWallLocationLine(wall, curEle)
            Dim moveLineObj As GraphicsBlock = GetCrossPartObj(lineObj, backGroundPartObj)
            ' Every processed wall gets the same height, e.g. up 3.2 and down 0.1 give 3.1; Abs
            ' keeps it positive if the order is reversed.
            WallHeight(i) = Abs(lineDecoUpheight - lineDecoDownheight)
            colPart.Add(moveLineObj)
            colPart.Add(calcObj)
            If calcObj Is Nothing Then
                Dim backgroundObj() As GraphicsBlock = GetWallSideNotParallelMidLine(wall, True)
                Dim calObj As GraphicsBlock = Nothing
                ' The first side line that overlaps the graphic is used.
                For Each obj As GraphicsBlock In backgroundObj
                    calObj = GetCrossPartObj(obj, baowenGraphy)
                    If Not calObj Is Nothing Then Exit For
                Next
                colPart.Add(calObj)
                ' With no overlap at all, the full graphic length is used as the length.
                If calObj Is Nothing Then
                    len(i) = baowenGraphy.CalcLen()
                    boardPly(i) = GetBoardPly1(curEle, colFloor, Nothing, False, baowenGraphy, QM3DCheckIdClass)
                    polePartLen(i) = GetPoleLengthWithoutWall(curEle, colPole, baowenGraphy, QM3DCheckIdClass)
                    GirderHeights(i) = 0

                Else
                    len(i) = calObj.CalcLen()
                    boardPly(i) = GetBoardPly1(curEle, colFloor, Nothing, False, calObj, QM3DCheckIdClass)
                    polePartLen(i) = GetPoleLengthWithoutWall(curEle, colPole, baowenGraphy, QM3DCheckIdClass)
                    GirderHeights(i) = 0
                End If
                ' This path makes no opening, girder or pole deductions.
                WindowArea(i) = 0
                DoorArea(i) = 0
                girderArea(i) = 0
                PoleLen(i) = 0
            Else
                colPart.Add(Nothing)
                '计算墙面扣除面积
                len(i) = CInt(calcObj.CalcLen())
                boardPly(i) = GetBoardPly1(curEle, colFloor, Nothing, False, moveLineObj, QM3DCheckIdClass)
                ' windowsPapram and doorParam are replaced for each wall, so after the loop they
                ' hold only the last processed wall's data.
                windowsPapram = New Collection
                WindowArea(i) = CalcWindowArea(colMCD, moveLineObj, wall, linearDecoHoleCondition, windowsPapram, WindowAreaFormula, QM3DCheckIdClass, "")
                doorParam = New Collection
                DoorArea(i) = CalcDoorArea(colMCD, moveLineObj, DoorWidth(i), wall, doorParam, DoorAreaFormula, QM3DCheckIdClass)
                ' DoorArea becomes the total deduction, e.g. door 2.0 + window 1.5 + opening 0.5 =
                ' 4.0.
                DoorArea(i) += WindowArea(i)
                Dim strmlcAreaFormula As String = String.Empty
                Dim mlcArea As Double = CalcMLCArea1(colMCD, moveLineObj, curEle, wall, strmlcAreaFormula, mlcMinLen, Nothing, mlcParam, QM3DCheckIdClass, True)
                DoorArea(i) += mlcArea
                If strmlcAreaFormula.Length > 0 Then
                    ' Formulas from all walls are joined into one string, each followed by ";".
                    mlcAreaFormula &= strmlcAreaFormula & ";"
                End If
                Dim outWallPoleInfo() As PoleInfoClass = Nothing
                ' CalcPoleLen runs before the wall and girder calls, which receive the same
                ' outWallPoleInfo; the girder call also receives PoleLen(i).
                PoleLen(i) = CalcPoleLen(colPole, wall, calcObj, outWallPoleInfo, QM3DCheckIdClass)
                TWallLen(i) = CalcWallLen(colTwall, wall, calcObj, outWallPoleInfo, QM3DCheckIdClass)
                QWallLen(i) = CalcWallLen(colQwall, wall, calcObj, outWallPoleInfo, QM3DCheckIdClass)
                ' GetGirderArea also writes girderAreaWithoutPole(i) and both girder formula
                ' strings.
                girderArea(i) = GetGirderArea(colGirder, calcObj, wall, PoleLen(i), outWallPoleInfo, girderOutFormula, girderAreaWithoutPole(i), girderOutFormulaWithoutPole)
                ' GirderHeights is zero in this branch as well.
                Dim girderHeight As Double = 0
                GirderHeights(i) = girderHeight
            End If
            ' The key is the wall Id as text; a wall listed twice makes Collection.Add throw on
            ' the duplicate key.
            colWallParam.Add(colPart, CStr(wall.Id.IntegerValue))
        Next i
    End Sub
#End Region


End Class
