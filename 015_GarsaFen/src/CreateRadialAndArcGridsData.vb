' Builds a polar grid system in the active Revit document: straight grids along each angle, arc
' grids at each radius, and optional dimension strings between the arcs. InitData must run first,
' since it derives the angular span, the radial span and the insertion offset from the AxesOrder
' settings into fields. CreateGrids then makes the radial grids, keeping the first and last as
' dimension baselines, and the arc grids, collecting the partial arcs in a list.
' CreateGridsDimension reads those fields, so it only produces dimensions after CreateGrids has
' run.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class CreateRadialAndArcGridsData
    Inherits CreateGridsData

    ''' <summary>
    ''' Difference between the last and first entries of AxesOrder.RadialLength; it sets how far the
    ''' radial grids reach past the start radius.
    ''' </summary>
    Private m_RadialLength As Double = 0
    ''' <summary>
    ''' Angular span in radians from the first to the last AngleValue; it decides between the
    ''' full-circle and partial-arc branches in CreateArcGrids.
    ''' </summary>
    Private m_Angle As Double
    Private m_StartAngle As Double
    Private m_EndAngle As Double
    ''' <summary>
    ''' Only partial arcs are added here, so a full-circle layout leaves this list empty and
    ''' produces no dimensions.
    ''' </summary>
    Private m_arcGridList As New List(Of Grid)

    ''' <summary>
    ''' First and last radial grids, used as the lines along which arc spacing is dimensioned.
    ''' </summary>
    Private m_StartLengthGrid As Grid
    Private m_EndLengthGrid As Grid
    ''' <summary>
    ''' Fills the inherited document, creator and label fields that the base helpers such as NewGrid
    ''' and ReName rely on.
    ''' </summary>
    Sub New(ByVal application As UIApplication, ByVal labels As ArrayList)
        m_revitDoc = application.ActiveUIDocument.Document
        m_appCreator = application.Application.Create
        docCreator = application.ActiveUIDocument.Document.Create
        m_labelsList = labels
    End Sub

    Public Sub InitData(ByVal AxesOrder As AxesOrderClass)
        Me.AxesOrder = AxesOrder
        ' An empty radius list gives a span of zero rather than indexing an empty list.
        If AxesOrder.RadialLength.Count = 0 Then
            m_RadialLength = 0
        Else
            ' Example: RadialLength of 0, 5 and 12 gives a span of 12 - 0 = 12.
            m_RadialLength = CDbl(AxesOrder.RadialLength(AxesOrder.RadialLength.Count - 1)) - CDbl(AxesOrder.RadialLength(0))
        End If
        If AxesOrder.AngleValue.Count = 0 Then
            m_StartAngle = 0
            m_EndAngle = 0
            m_Angle = 0
        Else
            m_StartAngle = CDbl(AxesOrder.AngleValue(0))
            m_EndAngle = CDbl(AxesOrder.AngleValue(AxesOrder.AngleValue.Count - 1))
            ' Example: angles 0 and 1.5708 give StartAngle 0, EndAngle 1.5708 and a span of 1.5708
            ' radians.
            m_Angle = m_EndAngle - m_StartAngle
        End If


        Dim y1 As Double = Math.Sin(AxesOrder.StartAngle)
        Dim x1 As Double = Math.Cos(AxesOrder.StartAngle)
        ' Index 1 puts the insertion point at the centre, 2 on the start radius and 3 on the outer
        ' radius, both along AxesOrder.StartAngle. Example: StartRadius 10, span 20, StartAngle 0
        ' and index 3 give InsertX 30 and InsertY 0, and every grid is later moved by (-30, 0).
        Select Case AxesOrder.InsertIndex
            Case 1
                AxesOrder.InsertX = 0
                AxesOrder.InsertY = 0
            Case 2
                AxesOrder.InsertX = AxesOrder.StartRadius * x1
                AxesOrder.InsertY = AxesOrder.StartRadius * y1
            Case 3
                AxesOrder.InsertX = (AxesOrder.StartRadius + m_RadialLength) * x1
                AxesOrder.InsertY = (AxesOrder.StartRadius + m_RadialLength) * y1
        End Select
    End Sub

    Public Sub CreateGrids()
        ' VB's Or evaluates both operands, so arc grids are still created when some radial grids
        ' failed; any nonzero failure count gives one message.
        If (CreateRadialGrids() <> 0) Or (CreateArcGrids() <> 0) Then
            ShowMessage("创建失败", "Failed")
        End If
    End Sub


    Private Function CreateRadialGrids() As Integer
        Dim fialCunt As Integer = 0
        ' One straight grid per angle, labelled from the label list at the same index.
        For number As Integer = 0 To AxesOrder.AngleValue.Count - 1
            Try
                Dim x1 As Double = Math.Cos(CDbl(AxesOrder.AngleValue(number)))
                Dim y1 As Double = Math.Sin(CDbl(AxesOrder.AngleValue(number)))
                ' The line starts 12 units inside the start radius and ends 12 units beyond
                ' StartRadius plus the radial span, so it overhangs the arcs at both ends.
                Dim pS As New XYZ(m_xOrigin + (AxesOrder.StartRadius - 12) * x1, m_yOrigin + (AxesOrder.StartRadius - 12) * y1, 0)
                Dim pE As New XYZ(m_xOrigin + (AxesOrder.StartRadius + m_RadialLength + 12) * x1, m_yOrigin + (AxesOrder.StartRadius + m_RadialLength + 12) * y1, 0)
                ' The line runs from the outer point to the inner point, which fixes the grid's
                ' direction.
                Dim line As Line = Me.NewLine(pE, pS)
                Dim grid As Grid = Me.NewGrid(line)
                ' IsZX picks between two label lists, both indexed by the same position as the
                ' angle.
                If AxesOrder.IsZX Then
                    Me.ReName(grid, CStr(AxesOrder.AxesAngle(number)), Nothing)
                Else
                    Me.ReName(grid, CStr(AxesOrder.FxAxesAngle(number)), Nothing)
                End If

                '平移轴网
                ElementTransformUtils.MoveElement(m_revitDoc, grid.Id, New XYZ(-AxesOrder.InsertX, -AxesOrder.InsertY, 0))
                ' With a single angle only the start grid is set; the end grid stays Nothing, and
                ' the dimension code skips the second baseline when it is Nothing.
                If number = 0 Then
                    m_StartLengthGrid = grid
                ElseIf number = AxesOrder.AngleValue.Count - 1 Then
                    m_EndLengthGrid = grid
                End If
            Catch ex As Exception
                ' A failed grid is counted and the loop continues with the next angle.
                fialCunt = fialCunt + 1
            End Try
        Next
        Return fialCunt
    End Function

    Private Function CreateArcGrids() As Integer
        Dim fialCunt As Integer = 0

        For number As Integer = 0 To AxesOrder.RadialLength.Count - 1
            Try
                ' Arcs are built around the unshifted origin and moved by the same insertion
                ' offset as the radial grids afterwards, so both sets stay aligned.
                Dim center As New XYZ(m_xOrigin, m_yOrigin, 0)
                ' Each entry of RadialLength is used directly as the arc radius.
                Dim radial As Double = CDbl(AxesOrder.RadialLength(number))
                ' A span of 2π or more is drawn as two half-circle grids; the second takes the
                ' same label with "#" appended.
                If (m_Angle = 6.28318530717958) Or (m_Angle > 6.28318530717958) Then '如果整圆，应切割为两个半圆
                    Dim arc1 As Arc = Me.TransformArc(center, radial, 0, 3.14159265358979, BubbleLocation.StartPoint)
                    Dim arc2 As Arc = Me.TransformArc(center, radial, 3.14159265358979, 6.28318530717958, BubbleLocation.StartPoint)


                    Dim grid1 As Grid = Me.NewGrid(arc1)
                    If AxesOrder.IsZX Then
                        Me.ReName(grid1, CStr(AxesOrder.AxesLength(number)), Nothing)
                    Else
                        Me.ReName(grid1, CStr(AxesOrder.FxAxesLength(number)), Nothing)
                    End If

                    ElementTransformUtils.MoveElement(m_revitDoc, grid1.Id, New XYZ(-AxesOrder.InsertX, -AxesOrder.InsertY, 0))

                    Dim grid2 As Grid = Me.NewGrid(arc2)
                    If AxesOrder.IsZX Then
                        Me.ReName(grid2, CStr(AxesOrder.AxesLength(number)) & "#", Nothing)
                    Else
                        Me.ReName(grid2, CStr(AxesOrder.FxAxesLength(number)) & "#", Nothing)
                    End If
                    ElementTransformUtils.MoveElement(m_revitDoc, grid2.Id, New XYZ(-AxesOrder.InsertX, -AxesOrder.InsertY, 0))
                Else
                    ' Below this span the arc is lengthened by m_ExtensionDegree at each end; at
                    ' or above it, the arc keeps exactly the start-to-end angles.
                    If m_Angle < 5.497787143782133 Then
                        Dim arc1 As Arc = Me.TransformArc(center, radial, m_StartAngle - m_ExtensionDegree, m_EndAngle + m_ExtensionDegree, BubbleLocation.StartPoint)
                        Dim grid1 As Grid = Me.NewGrid(arc1)
                        If AxesOrder.IsZX Then
                            Me.ReName(grid1, CStr(AxesOrder.AxesLength(number)), Nothing)
                        Else
                            Me.ReName(grid1, CStr(AxesOrder.FxAxesLength(number)), Nothing)
                        End If
                        ElementTransformUtils.MoveElement(m_revitDoc, grid1.Id, New XYZ(-AxesOrder.InsertX, -AxesOrder.InsertY, 0))
                        m_arcGridList.Add(grid1)
                    Else
                        Dim arc1 As Arc = Me.TransformArc(center, radial, m_StartAngle, m_EndAngle, BubbleLocation.StartPoint)
                        Dim grid1 As Grid = Me.NewGrid(arc1)
                        If AxesOrder.IsZX Then
                            Me.ReName(grid1, CStr(AxesOrder.AxesLength(number)), Nothing)
                        Else
                            Me.ReName(grid1, CStr(AxesOrder.FxAxesLength(number)), Nothing)
                        End If
                        ElementTransformUtils.MoveElement(m_revitDoc, grid1.Id, New XYZ(-AxesOrder.InsertX, -AxesOrder.InsertY, 0))
                        m_arcGridList.Add(grid1)
                    End If
                End If
            Catch ex As Exception
                fialCunt = fialCunt + 1
            End Try
        Next
        Return fialCunt
    End Function

    Public Sub CreateGridsDimension()
        CreateGridsDimension(m_arcGridList, m_StartLengthGrid, m_EndLengthGrid)
    End Sub

    ''' <summary>
    ''' For each neighbouring pair of arcs, dimensions the gap where they cross a baseline radial
    ''' grid, then, with more than two arcs, adds one overall dimension offset from that baseline.
    ''' Bstart chooses the baseline: True uses grid1 and False uses grid2, and nothing is drawn
    ''' unless Blength is set.
    ''' </summary>
    Private Sub CreateGridsDimension(ByVal GridList1 As List(Of Grid), ByVal grid1 As Grid, ByVal grid2 As Grid)
        Dim p1, p2 As XYZ
        Dim dimensionLine As Line = Nothing
        Dim ra As New ReferenceArray
        Dim [dim] As Dimension

        Dim IResultArray1 As IntersectionResultArray = Nothing
        Dim IResultArray2 As IntersectionResultArray = Nothing

        ' With fewer than two arcs there is no gap to measure.
        If GridList1.Count < 2 Then
            Exit Sub
        End If
        '创建标注
        Using tran As New Transaction(m_revitDoc, "CreateDimension")
        tran.Start()


        ' ra gets exactly the two references of the current pair and is cleared at the end of each
        ' pass.
        For n As Integer = 0 To GridList1.Count - 2

            Dim ams As New DB.Structure.AnalyticalModelSelector(GridList1.Item(n).Curve)
            ams.CurveSelector = DB.Structure.AnalyticalCurveSelector.StartPoint
            ra.Append(New Reference(GridList1.Item(n)))

            ams = New DB.Structure.AnalyticalModelSelector(GridList1.Item(n + 1).Curve)
            ams.CurveSelector = DB.Structure.AnalyticalCurveSelector.EndPoint
            ra.Append(New Reference(GridList1.Item(n + 1)))

            ' Intersect fills the result arrays by reference with the crossing points of the
            ' baseline and each arc.
            grid1.Curve.Intersect((GridList1.Item(n).Curve), IResultArray1)
            grid1.Curve.Intersect((GridList1.Item(n + 1).Curve), IResultArray2)
            ' Only the first intersection point is used, and a crossing is required here; this
            ' code is outside any Try.
            p1 = IResultArray1(0).XYZPoint
            p2 = IResultArray2(0).XYZPoint
            dimensionLine = ComponentFunctionLib.GeometryClass.CreateLine(p1, p2)
            If AxesOrder.Blength Then
                If AxesOrder.Bstart Then


                    Try
                        [dim] = m_revitDoc.Create.NewDimension(m_revitDoc.ActiveView, dimensionLine, ra)
                    Catch ex As Exception
                        MsgBox("尺寸标注绘制失败！", , "提示：")
                    End Try

                End If
            End If

            ' The arrays are cleared so the grid2 intersections do not mix with the grid1 results.
            IResultArray1.Clear()
            IResultArray2.Clear()
            If grid2 IsNot Nothing Then
            grid2.Curve.Intersect((GridList1.Item(n).Curve), IResultArray1)
            grid2.Curve.Intersect((GridList1.Item(n + 1).Curve), IResultArray2)

            p1 = IResultArray1(0).XYZPoint
            p2 = IResultArray2(0).XYZPoint
            dimensionLine = ComponentFunctionLib.GeometryClass.CreateLine(p1, p2)
            If AxesOrder.Blength Then
                If Not AxesOrder.Bstart Then
                    Try
                        [dim] = m_revitDoc.Create.NewDimension(m_revitDoc.ActiveView, dimensionLine, ra)
                    Catch ex As Exception
                        MsgBox("尺寸标注绘制失败！", , "提示：")
                    End Try
                End If
            End If


            End If
            ra.Clear()
        Next


        ' The overall dimension references only the innermost and outermost arcs of the list.
        If GridList1.Count > 2 Then
            Dim ams As New DB.Structure.AnalyticalModelSelector(GridList1.Item(0).Curve)
            ams.CurveSelector = DB.Structure.AnalyticalCurveSelector.StartPoint
            ra.Append(New Reference(GridList1.Item(0)))


            ams = New DB.Structure.AnalyticalModelSelector(GridList1.Item((GridList1.Count - 1)).Curve)
            ams.CurveSelector = DB.Structure.AnalyticalCurveSelector.EndPoint
            ra.Append(New Reference(GridList1.Item(GridList1.Count - 1)))

            Dim direction1 As XYZ = CType(grid1.Curve, Line).Direction

            ' The baseline direction is turned 90 degrees about Z, and the end points are shifted
            ' 2 units that way so the overall string sits beside the pair dimensions.
            direction1 = RevitGeometryLib.MeMatrix.MatrixRotationOnZ(direction1, Math.PI / 2)

            grid1.Curve.Intersect((GridList1.Item(0).Curve), IResultArray1)
            grid1.Curve.Intersect((GridList1.Item(GridList1.Count - 1).Curve), IResultArray2)
            p1 = IResultArray1(0).XYZPoint + direction1 * 2
            p2 = IResultArray2(0).XYZPoint + direction1 * 2
            dimensionLine = ComponentFunctionLib.GeometryClass.CreateLine(p1, p2)
            If AxesOrder.Blength Then
                If AxesOrder.Bstart Then
                    Try
                        [dim] = m_revitDoc.Create.NewDimension(m_revitDoc.ActiveView, dimensionLine, ra)
                    Catch ex As Exception
                        MsgBox("尺寸标注绘制失败！", , "提示：")
                    End Try
                End If
            End If

            If grid2 IsNot Nothing Then
            ' The grid2 direction is turned the opposite way, -90 degrees, for its offset.
            Dim direction2 As XYZ = RevitGeometryLib.MeMatrix.MatrixRotationOnZ(CType(grid2.Curve, Line).Direction, -Math.PI / 2)
            grid2.Curve.Intersect((GridList1.Item(0).Curve), IResultArray1)
            grid2.Curve.Intersect((GridList1.Item(GridList1.Count - 1).Curve), IResultArray2)

            p1 = IResultArray1(0).XYZPoint + direction2 * 2
            p2 = IResultArray2(0).XYZPoint + direction2 * 2
            dimensionLine = ComponentFunctionLib.GeometryClass.CreateLine(p1, p2)
            If AxesOrder.Blength Then
                If Not AxesOrder.Bstart Then
                    Try
                        [dim] = m_revitDoc.Create.NewDimension(m_revitDoc.ActiveView, dimensionLine, ra)
                    Catch ex As Exception
                        MsgBox("尺寸标注绘制失败！", , "提示：")
                    End Try
                End If
            End If

            End If
            ra.Clear()
        End If
        ' All dimensions for this call are committed together; a failed dimension only shows a
        ' message and does not stop the rest.
        tran.Commit()
        End Using
    End Sub

End Class
