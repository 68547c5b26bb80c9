' Accumulates, for one pole, the side-face areas that crossing walls, girders, stairs, other poles
' and related components overlap, adding each overlap into a per-category ByRef total. Crossing
' poles are first turned into elevation-tagged area shapes. Each side line of the pole is then cut
' against all candidates by GetLevelLineGraphyWithGirderAndBoard, grouped by elevation with
' OrderAreaGraphysByElevation and de-overlapped with GetOrderObjParamWithoutRepeat. Each remaining
' segment contributes its length times its height overlap with the pole. The totals and
' col3DCheckId are only added to, never reset, so callers own their starting values.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Windows
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports CADLib
Imports ComponentProper
Imports CptLib
Imports Grapy2DLib
Imports ElevationLib
Imports RevitLib.RevitVersionClass
Imports SqlDbOperating
Imports LockClass
Imports System.Runtime.InteropServices
Imports CommonLib

Partial Public Class PoleClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Relies on the instance fields upheight, downHeight and zcDownHeight, together with m_doc and
    ''' m_app, so they must be set for the current pole before the call.
    ''' </summary>
    Private Sub GetPoleModuleOverGirderAndBoardArea(pole As Element, colPoleSideLine As Collection, mbGirderCondition As Double, colCrossFloor As Collection, colCrossGirder As Collection, colCrossRFQGirder As List(Of GirderInfo), colCrossPole As Collection, wkItemLen As Double, colCrossStairs As Collection, isCalcBoardEdgeOverlay As Boolean, isCalcGirderEdgeOverlay As Boolean, isUltra As Boolean, ultraCondition As Double, upCondition As Double, wallLineParam As List(Of OverObjClass), colLJYParam As Collection, ByRef wallGirderBoardLineParam As List(Of OverObjClass), ByRef boardArea As Double, ByRef girderArea As Double, ByRef rfqGirderArea As Double, ByRef stairsArea As Double, ByRef jclArea As Double, ByRef ljyArea As Double, ByRef poleArea As Double, ByRef col3DCheckId As Collection)
        ' Returns without changing any total when every crossing collection is Nothing or empty;
        ' wall lines and colLJYParam alone do not trigger any work.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso
            (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso
             (colCrossStairs Is Nothing OrElse colCrossStairs.Count = 0) AndAlso
              (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso
               (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) Then
            Exit Sub
        End If
        Dim judge As New Judgement()
        Dim col As New Collection()

        If Not colCrossPole Is Nothing AndAlso colCrossPole.Count > 0 Then
            For Each eachPole As Element In colCrossPole
                Dim temPoleAreaGraphy As CadLib.GraphicsBlock
                Dim tempPoleLevelAreaGraphy As LevelAreaGraphy
                Dim temUpHeight As Integer = 0
                Dim temdownHeight As Integer = 0
                Dim CrossIsAssign As Integer = 0
                Call MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, eachPole, temUpHeight, temdownHeight)
                ' Only crossing poles whose absolute height range overlaps the upheight/downHeight
                ' fields are turned into area shapes for col.
                If IsCross(upheight, downHeight, temUpHeight, temdownHeight, CrossIsAssign) = True Then
                    temPoleAreaGraphy = Nothing
                    If MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, eachPole, temPoleAreaGraphy) = True Then
                        ' For poles that IsGZZMYC accepts, the area shape is rebuilt from the
                        ' type's 基本高度 and 设计宽度 parameters instead of the stored shape; 304.8
                        ' converts Revit internal feet to millimetres and CInt rounds, e.g. 2.5 ft
                        ' gives 762.
                        If judge.IsGZZMYC(m_doc, eachPole, temPoleAreaGraphy) = True Then
                            Dim mbHeight As Double = CInt(GetElemParameter(m_doc.GetElement(eachPole.GetTypeId), "基本高度").AsDouble * 304.8)
                            Dim wkLevelLineLen As Double = CInt(GetElemParameter(m_doc.GetElement(eachPole.GetTypeId), "设计宽度").AsDouble * 304.8)
                            Dim _tempGraphy As CadLib.GraphicsBlock = ConstructGZZMYCAreaObj(m_doc, eachPole, mbHeight, wkLevelLineLen, wkItemLen, 0)
                            tempPoleLevelAreaGraphy = New LevelAreaGraphy() With {.areaGraphy = _tempGraphy, .downheight = temdownHeight, .upheight = temUpHeight, .Elem = eachPole}
                            col.Add(tempPoleLevelAreaGraphy)
                        Else
                            tempPoleLevelAreaGraphy = New LevelAreaGraphy() With {.areaGraphy = temPoleAreaGraphy, .downheight = temdownHeight, .upheight = temUpHeight, .Elem = eachPole}
                            col.Add(tempPoleLevelAreaGraphy)
                        End If
                    End If
                End If
            Next
        End If
        Dim eachPoleDownHeight As Integer = 0
        Dim eachPoleUpHeight As Integer = 0

        Call MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, eachPoleDownHeight, eachPoleUpHeight)
        '将一些异常的图元过滤掉。尤其是弹性区的工艺综合开洞，有可能弹性区很大。
        If eachPoleDownHeight - zcDownHeight > upCondition Then
            ' Caps the value at upCondition above zcDownHeight, e.g. zcDownHeight 1000 and
            ' upCondition 3000 turn 5000 into 4000; values within the limit stay unchanged.
            eachPoleDownHeight = zcDownHeight + upCondition
        End If

        '2017-7-11 若勾选超高墙面，墙上立管向上加上超高条件
        If isUltra = True Then
            ' Exits with nothing added unless eachPoleDownHeight exceeds eachPoleUpHeight by more
            ' than ultraCondition; otherwise eachPoleUpHeight rises by ultraCondition, e.g. 0 and
            ' 4000 with ultraCondition 3600 leave the range 3600 to 4000.
            If eachPoleDownHeight <= eachPoleUpHeight + ultraCondition Then
                Exit Sub
            Else
                eachPoleUpHeight = eachPoleUpHeight + ultraCondition
            End If
        End If

        ' Ensures the ByRef list exists before it is passed on to
        ' GetLevelLineGraphyWithGirderAndBoard, so the caller may pass Nothing.
        If wallGirderBoardLineParam Is Nothing Then
            wallGirderBoardLineParam = New List(Of OverObjClass)
        End If
        If Not colPoleSideLine Is Nothing AndAlso colPoleSideLine.Count <> 0 Then
            Dim t = 0
            ' Each side line is processed on its own, and overlaps found on different side lines
            ' are all summed into the same totals.
            For Each eachPoleSideLine As CadLib.GraphicsBlock In colPoleSideLine
                t = t + 1
                Dim ttV As List(Of CptLib.OverObjClass) = Nothing
                '获取  第J根立管的  L根边线与前面所有梁板跨的相交的最小分割值 集合
                Dim lineOverGirderBoard As List(Of CptLib.OverObjClass) = GetLevelLineGraphyWithGirderAndBoard(pole, 1, mbGirderCondition, eachPoleSideLine, wallLineParam, col, colLJYParam, colCrossFloor, colCrossGirder, colCrossRFQGirder, colCrossStairs, isCalcBoardEdgeOverlay, isCalcGirderEdgeOverlay, wallGirderBoardLineParam, ttV)
                '对与立管相交的、已经被其他梁板跨遮挡后的线段按照高度进行分组。
                Dim lsAreaToCal = OrderAreaGraphysByElevation(lineOverGirderBoard)
                ' A Nothing grouping means this side line produced nothing to count and is
                ' skipped.
                If Not lsAreaToCal Is Nothing Then
                    For Each perGroupLineToCal As List(Of CptLib.OverObjClass) In lsAreaToCal
                        '对组内的相交线段 合并重叠的线段。
                        If perGroupLineToCal.Count <> 0 Then
                            '对每个小组的相交线进行相同构件去重叠的操作.相同构件的遮挡相互抵消。第一根线段只会被其他构件遮挡。
                            Dim tempo As List(Of CptLib.OverObjClass) = Nothing
                            Call GetOrderObjParamWithoutRepeat(eachPoleSideLine, perGroupLineToCal, tempo)
                            If Not tempo Is Nothing AndAlso tempo.Count > 0 Then
                                For Each ttt As CptLib.OverObjClass In tempo
                                    ' Segments with id 0 or priority 100 are left out of every
                                    ' total and of col3DCheckId.
                                    If ttt.id = 0 OrElse ttt.priority = 100 Then
                                        Continue For
                                    End If
                                    ' The category comes from the element's 元素类型 value; the
                                    ' branches below are tested in order, so a type name match
                                    ' wins over the priority checks and the StairsLanding test.
                                    Dim tType = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(ttt.id)), m_doc, "元素类型")
                                    Dim hs = 0
                                    ' hs receives the height overlap between the pole's range and
                                    ' the segment's range; the area added is segment length times
                                    ' that overlap, e.g. CalcLen 500 and hs 1200 add 600000.
                                    If IsCross(eachPoleDownHeight, eachPoleUpHeight, ttt.upHeight, ttt.downHeight, hs) Then
                                        If tType = "墙体" Then
                                            ' Walls are counted into boardArea; there is no
                                            ' separate wall total.
                                            boardArea = boardArea + ttt.obj.CalcLen * hs
                                        ElseIf tType = "梁" OrElse tType = "钢梁" OrElse tType = "砌体梁" OrElse tType = "预制组合梁" OrElse tType = "砼叠合梁" Then
                                            girderArea = girderArea + ttt.obj.CalcLen * hs
                                        ElseIf tType = "构造柱" Then
                                            jclArea = jclArea + ttt.obj.CalcLen * hs
                                        ElseIf ttt.priority = 7 Then
                                            ljyArea = ljyArea + ttt.obj.CalcLen * hs
                                        ElseIf TypeOf m_doc.GetElement(New ElementId(ttt.id)) Is StairsLanding Then
                                            stairsArea = stairsArea + ttt.obj.CalcLen * hs
                                        ElseIf tType = "立管" Then
                                            poleArea = poleArea + ttt.obj.CalcLen * hs
                                        ElseIf ttt.priority = 3 Then
                                            rfqGirderArea = rfqGirderArea + ttt.obj.CalcLen * hs
                                        End If
                                        ' Ids are keyed by their string form and checked first
                                        ' because Collection.Add throws when the key already
                                        ' exists; segments that match no branch above are still
                                        ' recorded here.
                                        If Not col3DCheckId.Contains(ttt.id.ToString) Then col3DCheckId.Add(ttt.id, ttt.id.ToString)
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            Next
        End If
    End Sub

End Class
