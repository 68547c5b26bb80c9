' Builds Revit grid lines for an orthogonal or skewed axis layout described by an AxesOrderClass,
' then adds dimension strings between them. InitData must run first: it stores the axis
' description, creates the grid types, and works out the horizontal and vertical spans and the
' insertion corner. CreateGrids then compares the labels on opposite edges (left against right,
' down against up). It creates a grid for each label the two edges share and one for each label
' found on only one edge, moves every grid so the chosen corner sits at the origin, and rotates it
' about the origin. The grids are collected into four per-edge lists kept in position order, and
' CreateGridsDimension later walks these lists in adjacent pairs to place dimensions.
Imports ComponentFunctionLib.GeometryClass
Imports ComponentFunctionLib.GeometryMath
Imports ComponentFunctionLib.RevitAPIFun
Imports ComponentFunctionLib.ClassFun

''' <summary>
''' The document, the element creators, the origin offsets (m_xOrigin, m_yOrigin), the two grid
''' types and the helpers NewLine, NewGrid and ReName come from CreateGridsData. This class adds the
''' spans and the four per-edge grid lists that link grid creation to dimensioning.
''' </summary>
Public Class CreateOrthogonalGridsData
    Inherits CreateGridsData
    '初始化数据
    Private m_xMaxLength As Double
    ''' <summary>
    ''' Vertical span of the layout: the larger of the last LeftValue and the last RightValue.
    ''' m_xMaxLength is the same for DownValue and UpValue. Both read the last entry as the furthest
    ''' position, so the value lists are expected to ascend.
    ''' </summary>
    Private m_yMaxLength As Double
    ''' <summary>
    ''' Each edge list holds the grids seen from that edge, in ascending position. A grid shared by
    ''' both edges of a pair goes into both lists. CreateGridsDimension dimensions consecutive
    ''' entries, so a wrong order gives wrong dimensions.
    ''' </summary>
    Private m_leftGridList As New List(Of Autodesk.Revit.DB.Grid)
    Private m_rightGridList As New List(Of Autodesk.Revit.DB.Grid)
    Private m_upGridList As New List(Of Autodesk.Revit.DB.Grid)
    Private m_downGridList As New List(Of Autodesk.Revit.DB.Grid)
    ''' <summary>
    ''' Only caches the document, the creators and the label list. Nothing is computed until
    ''' InitData is called.
    ''' </summary>
    Public Sub New(ByVal application As Autodesk.Revit.UI.UIApplication, ByVal labels As ArrayList)
        m_revitDoc = application.ActiveUIDocument.Document
        m_appCreator = application.Application.Create
        Me.docCreator = application.ActiveUIDocument.Document.Create

        Me.m_labelsList = labels
    End Sub
    ''' <summary>
    ''' Must be called before CreateGrids or CreateGridsDimension, because those read AxesOrder,
    ''' both spans and InsertX/InsertY, which are set here.
    ''' </summary>
    Public Sub InitData(ByVal AxesOrder As AxesOrderClass)
        NewGridType(Me.m_revitDoc)
        Me.AxesOrder = AxesOrder
        Dim xlength As Double
        Dim ylength As Double
        ' An edge with no values counts as a span of 0, so the other edge of the pair alone sets
        ' the maximum.
        If AxesOrder.DownValue.Count = 0 Then
            xlength = 0
        Else
            xlength = AxesOrder.DownValue(AxesOrder.DownValue.Count - 1)
        End If
        If AxesOrder.UpValue.Count = 0 Then
            ylength = 0
        Else
            ylength = AxesOrder.UpValue(AxesOrder.UpValue.Count - 1)
        End If
        ' Example: if DownValue ends at 30 and UpValue ends at 24, m_xMaxLength is 30, and every
        ' horizontal grid is drawn 30 plus 24 units of overhang long.
        m_xMaxLength = Math.Max(xlength, ylength)
        If AxesOrder.LeftValue.Count = 0 Then
            xlength = 0
        Else
            xlength = AxesOrder.LeftValue(AxesOrder.LeftValue.Count - 1)
        End If
        If AxesOrder.RightValue.Count = 0 Then
            ylength = 0
        Else
            ylength = AxesOrder.RightValue(AxesOrder.RightValue.Count - 1)
        End If
        m_yMaxLength = Math.Max(xlength, ylength)
        ' sin and cos of (π/2 − ZHAngle) give the x and y parts of a unit step along the slanted
        ' left edge. At ZHAngle = π/2 they are 0 and 1, so the edge is vertical. At ZHAngle = π/3
        ' they are 0.5 and about 0.866.
        Dim sin As Double = Math.Sin((Math.PI / 2) - AxesOrder.ZHAngle)
        Dim cos As Double = Math.Cos((Math.PI / 2) - AxesOrder.ZHAngle)
        ' InsertIndex picks which corner of the layout ends up at the origin once every grid has
        ' been moved by (−InsertX, −InsertY). Case 1 is the bottom-left corner, 2 the top of the
        ' left edge, 3 the top-right corner and 4 the bottom-right corner. Any other value leaves
        ' InsertX and InsertY as they already were.
        Select Case AxesOrder.InsertIndex
            Case 1
                AxesOrder.InsertX = 0
                AxesOrder.InsertY = 0
            Case 2
                ' The top of the slanted left edge lies m_yMaxLength along it. Example:
                ' m_yMaxLength = 20 at ZHAngle = π/3 gives (10, about 17.3). At π/2 it gives (0,
                ' 20).
                AxesOrder.InsertX = m_yMaxLength * sin
                AxesOrder.InsertY = m_yMaxLength * cos
            Case 3
                ' Case 3 adds the horizontal span to the top-left corner. With xMax = 30, yMax =
                ' 20 and a right angle, the result is (30, 20).
                AxesOrder.InsertX = m_xMaxLength + m_yMaxLength * sin
                AxesOrder.InsertY = m_yMaxLength * cos
            Case 4
                AxesOrder.InsertX = m_xMaxLength
                AxesOrder.InsertY = 0
        End Select
    End Sub
    '创建辅助轴网
    Public Sub CreateGrids()
        ' Or evaluates both sides, so CreateYGrids2 runs whatever CreateXGrids2 reports. The
        ' counts are not used further.
        If CreateXGrids2() <> 0 Or CreateYGrids2() <> 0 Then

        End If
    End Sub
    ''' <summary>
    ''' Creates the horizontal grids. It first sorts the left and right labels into shared,
    ''' left-only and right-only groups with a merge-style scan. It then builds each group, and
    ''' returns how many grids failed somewhere in creation or placement.
    ''' </summary>
    Private Function CreateXGrids2() As Integer
        Dim errCount As Integer = 0
        Dim bLeft As Boolean = False
        Dim axesLeft As ArrayList = AxesOrder.AxesLeft
        Dim axesRight As ArrayList = AxesOrder.AxesRight
        ' Labels are ordered by length first and then by StrComp, so "9" comes before "10" and "B"
        ' before "C". If the left edge's last label is the smaller one, the two lists are swapped
        ' (bLeft) so the outer loop always walks the list that reaches further.
        If (CStr(AxesOrder.AxesLeft(AxesOrder.AxesLeft.Count - 1)).Count < CStr(AxesOrder.AxesRight(AxesOrder.AxesRight.Count - 1)).Count) OrElse
            (CStr(AxesOrder.AxesLeft(AxesOrder.AxesLeft.Count - 1)).Count = CStr(AxesOrder.AxesRight(AxesOrder.AxesRight.Count - 1)).Count AndAlso
            StrComp(AxesOrder.AxesLeft(AxesOrder.AxesLeft.Count - 1), AxesOrder.AxesRight(AxesOrder.AxesRight.Count - 1)) = -1) Then
            bLeft = True
            axesLeft = AxesOrder.AxesRight
            axesRight = AxesOrder.AxesLeft
        End If
        ' After the scan, leftMoreRight holds indexes into AxesOrder.AxesLeft of labels on both
        ' edges. leftLessRight holds AxesLeft indexes of left-only labels, and leftCommon holds
        ' AxesRight indexes of right-only labels (the swap at the end restores this when bLeft is
        ' set).
        Dim leftCommon As New List(Of Integer)
        Dim leftLessRight As New List(Of Integer)
        Dim leftMoreRight As New List(Of Integer)
        For index As Integer = 0 To axesLeft.Count - 1
            Dim bFind As Boolean = False
            ' When the other list has one label or none, the scan is skipped. Every outer label is
            ' then classed as found only on its own side, and the other list's labels are not
            ' collected.
            If axesRight.Count > 1 Then
                ' The scan resumes after the right labels already consumed, meaning those matched
                ' or those classed as right-only. Each right label is therefore visited in
                ' sequence, as in a merge of two sorted lists.
                For rightIndex As Integer = leftCommon.Count + leftMoreRight.Count To axesRight.Count - 1
                    ' A match is recorded as an index into the original AxesLeft. When swapped,
                    ' that is rightIndex, otherwise index, so the shared-grid loop can always read
                    ' LeftValue and AxesLeft.
                    If CStr(axesLeft.Item(index)) = CStr(axesRight.Item(rightIndex)) Then
                        If bLeft Then
                            leftMoreRight.Add(rightIndex)
                        Else
                            leftMoreRight.Add(index)
                        End If
                        bFind = True
                        Exit For
                    Else
                        ' The outer label sorts before the current right label, so it cannot
                        ' appear further right. It is classed as belonging to its own list only.
                        If CStr(axesLeft.Item(index)).Count < CStr(axesRight.Item(rightIndex)).Count OrElse
                        (CStr(axesLeft.Item(index)).Count = CStr(axesRight.Item(rightIndex)).Count AndAlso StrComp(axesLeft.Item(index), axesRight.Item(rightIndex)) = -1) Then
                            leftLessRight.Add(index)
                            bFind = True
                            Exit For
                        Else
                            ' The right label sorts before the outer label, so it has no partner.
                            ' It is classed as right-only and the scan moves on to the next right
                            ' label.
                            If CStr(axesLeft.Item(index)).Count > CStr(axesRight.Item(rightIndex)).Count OrElse
                        (CStr(axesLeft.Item(index)).Count = CStr(axesRight.Item(rightIndex)).Count AndAlso StrComp(axesLeft.Item(index), axesRight.Item(rightIndex)) = 1) Then
                                leftCommon.Add(rightIndex)
                            End If
                        End If
                    End If
                Next
            End If
            ' Running off the end of the right list means no match, so the label goes to its own
            ' list's only-group.
            If Not bFind Then leftLessRight.Add(index)
        Next
        ' Example: AxesLeft = A,B,D and AxesRight = B,C,D, with no swap because both end in D. The
        ' scan gives leftLessRight = {0} (A), leftMoreRight = {1,2} (B, D) and leftCommon = {1} (C
        ' in AxesRight). With bLeft set, the two one-sided groups are exchanged back to these
        ' meanings.
        If bLeft = True Then
            Dim tempList As List(Of Integer) = leftLessRight
            leftLessRight = leftCommon
            leftCommon = tempList
        End If
        Dim index2 As Integer
        ' Shared grids are built first and appended in order. The one-sided grids that follow are
        ' inserted among them by position.
        For Each leftcom As Integer In leftMoreRight
            Try
                Dim cos As Double = Math.Cos((Math.PI / 2) - AxesOrder.ZHAngle)
                ' The horizontal line sits at height value·cos above the origin and overhangs the
                ' x span by 12 units on each side. Example: value 6 at π/2 gives y = m_yOrigin +
                ' 6, from x = m_xOrigin − 12 to m_xOrigin + xMax + 12.
                Dim linestart1 As New Autodesk.Revit.DB.XYZ(m_xOrigin - 12, m_yOrigin + CDbl(AxesOrder.LeftValue(leftcom)) * cos, 0)
                Dim lineend1 As New Autodesk.Revit.DB.XYZ(m_xOrigin + m_xMaxLength + 12, m_yOrigin + CDbl(AxesOrder.LeftValue(leftcom)) * cos, 0)
                Dim line1 As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                ' Shared grids get m_GridType_s. CreateGridsDimension checks a grid's type name to
                ' decide whether to reverse its curve.
                Dim grid As Autodesk.Revit.DB.Grid = NewGrid(line1, Me.m_GridType_s)
                ' The label comes from AxesLeft or FxAxesLeft at the same index, depending on
                ' IsZX, so the two label lists must line up with LeftValue.
                If AxesOrder.IsZX Then
                    ReName(grid, AxesOrder.AxesLeft(leftcom), Nothing)
                Else
                    ReName(grid, AxesOrder.FxAxesLeft(leftcom), Nothing)
                End If
                ' For a skewed layout the line is shifted right by value·sin so its start follows
                ' the slanted left edge. Example: value 10 at ZHAngle = π/3 shifts it 5 units.
                If MeMath.double_equals(AxesOrder.ZHAngle, Math.PI / 2) = False Then
                    Dim distance As Double = Math.Sin((Math.PI / 2) - AxesOrder.ZHAngle) * CDbl(AxesOrder.LeftValue(leftcom))
                    Dim ve As New Autodesk.Revit.DB.XYZ(distance, 0, 0)
                    Autodesk.Revit.DB.ElementTransformUtils.MoveElement(Me.m_revitDoc, grid.Id, ve)
                End If
                ' The order is fixed: the move puts the chosen insertion corner at the origin, and
                ' only then is the grid rotated about the vertical axis through (m_xOrigin,
                ' m_yOrigin). Rotating first would turn the grid about a different point.
                Autodesk.Revit.DB.ElementTransformUtils.MoveElement(Me.m_revitDoc, grid.Id, New Autodesk.Revit.DB.XYZ(-AxesOrder.InsertX, -AxesOrder.InsertY, 0))
                linestart1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 0)
                lineend1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 10)
                Dim rline As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)    '创建通过原点的垂直线
                Autodesk.Revit.DB.ElementTransformUtils.RotateElement(Me.m_revitDoc, grid.Id, rline, AxesOrder.RotateAngle)
                ' A shared grid belongs to both edges, so it goes into each list whose flag is
                ' set. A cleared flag leaves that edge without the grid and without its
                ' dimensions.
                If AxesOrder.Bleft Then m_leftGridList.Add(grid)
                If AxesOrder.Bright Then m_rightGridList.Add(grid)

            Catch ex As Exception
                ' A failure only skips this grid's list entry and is counted. A grid already
                ' created before the failure stays in the document.
                errCount += 1
            End Try
        Next
        index2 = 0
        ' Left-only grids use m_GridType_d and are slotted into the left list between the shared
        ' grids by position.
        For Each leftcom As Integer In leftLessRight
            Try
                Dim cos As Double = Math.Cos((Math.PI / 2) - AxesOrder.ZHAngle)
                Dim linestart1 As New Autodesk.Revit.DB.XYZ(m_xOrigin - 12, m_yOrigin + CDbl(AxesOrder.LeftValue(leftcom)) * cos, 0)
                Dim lineend1 As New Autodesk.Revit.DB.XYZ(m_xOrigin + m_xMaxLength + 12, m_yOrigin + CDbl(AxesOrder.LeftValue(leftcom)) * cos, 0)
                Dim line1 As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                Dim grid As Autodesk.Revit.DB.Grid = NewGrid(line1, m_GridType_d)
                If AxesOrder.IsZX Then
                    ReName(grid, AxesOrder.AxesLeft(leftcom), Nothing)
                Else
                    ReName(grid, AxesOrder.FxAxesLeft(leftcom), Nothing)
                End If
                If MeMath.double_equals(AxesOrder.ZHAngle, Math.PI / 2) = False Then
                    Dim distance As Double = Math.Sin((Math.PI / 2) - AxesOrder.ZHAngle) * CDbl(AxesOrder.LeftValue(leftcom))
                    Dim ve As New Autodesk.Revit.DB.XYZ(distance, 0, 0)
                    Autodesk.Revit.DB.ElementTransformUtils.MoveElement(Me.m_revitDoc, grid.Id, ve)
                End If
                Autodesk.Revit.DB.ElementTransformUtils.MoveElement(Me.m_revitDoc, grid.Id, New Autodesk.Revit.DB.XYZ(-AxesOrder.InsertX, -AxesOrder.InsertY, 0))
                linestart1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 0)
                lineend1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 10)
                Dim rline As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                Autodesk.Revit.DB.ElementTransformUtils.RotateElement(Me.m_revitDoc, grid.Id, rline, AxesOrder.RotateAngle)
                '比左侧大的轴线中 有只与右侧相同值的轴线
                Dim bExist As Boolean = False
                Dim index As Integer = 0
                ' Insertion goes before the first shared grid that lies further out. index counts
                ' the shared grids before it, and index2 counts one-sided grids already inserted.
                ' Example: shared at 10 and 30, left-only at 5 then 20. The 5 goes to slot 0
                ' giving 5,10,30, and the 20 goes to slot 1+1 giving 5,10,20,30. This assumes the
                ' one-sided values ascend in list order.
                For Each leftCommInt As Integer In leftMoreRight
                    If CDbl(AxesOrder.LeftValue(leftCommInt)) > CDbl(AxesOrder.LeftValue(leftcom)) Then
                        If AxesOrder.Bleft Then m_leftGridList.Insert(index + index2, grid)
                        index2 += 1
                        bExist = True
                        Exit For
                    End If
                    index += 1
                Next
                ' A grid beyond every shared grid is appended at the end of the list.
                If Not bExist Then
                    If AxesOrder.Bleft Then m_leftGridList.Add(grid)
                End If
            Catch ex As Exception
                errCount += 1
            End Try
        Next
        index2 = 0
        ' Right-only grids take their position and label from RightValue and
        ' AxesRight/FxAxesRight, indexed by the AxesRight indexes in leftCommon.
        For Each leftcom As Integer In leftCommon
            Try
                Dim cos As Double = Math.Cos((Math.PI / 2) - AxesOrder.ZHAngle)
                Dim linestart1 As New Autodesk.Revit.DB.XYZ(m_xOrigin - 12, m_yOrigin + CDbl(AxesOrder.RightValue(leftcom)) * cos, 0)
                Dim lineend1 As New Autodesk.Revit.DB.XYZ(m_xOrigin + m_xMaxLength + 12, m_yOrigin + CDbl(AxesOrder.RightValue(leftcom)) * cos, 0)
                ' The line runs from right to left, so its start point is on the right edge.
                ' CreateGridsDimension measures from GetEndPoint(0), so the right-side dimensions
                ' sit by these start points.
                Dim line1 As Autodesk.Revit.DB.Line = NewLine(lineend1, linestart1)     '创建有角度的线
                Dim grid As Autodesk.Revit.DB.Grid = NewGrid(line1, m_GridType_d)  '生成轴网对象
                If AxesOrder.IsZX Then
                    ReName(grid, AxesOrder.AxesRight(leftcom), Nothing)        '对轴号重命名
                Else
                    ReName(grid, AxesOrder.FxAxesRight(leftcom), Nothing)        '对轴号重命名
                End If
                If MeMath.double_equals(AxesOrder.ZHAngle, Math.PI / 2) = False Then
                    Dim distance1 As Double = Math.Sin((Math.PI / 2) - AxesOrder.ZHAngle) * CDbl(AxesOrder.RightValue(leftcom))
                    Dim ve As New Autodesk.Revit.DB.XYZ(distance1, 0, 0)
                    Autodesk.Revit.DB.ElementTransformUtils.MoveElement(Me.m_revitDoc, grid.Id, ve)
                End If
                Autodesk.Revit.DB.ElementTransformUtils.MoveElement(Me.m_revitDoc, grid.Id, New Autodesk.Revit.DB.XYZ(-AxesOrder.InsertX, -AxesOrder.InsertY, 0))
                linestart1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 0)
                lineend1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 10)
                Dim rline As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)    '创建通过原点的垂直线
                Autodesk.Revit.DB.ElementTransformUtils.RotateElement(Me.m_revitDoc, grid.Id, rline, AxesOrder.RotateAngle)   '将轴网旋转至最终角度
                Dim bExist As Boolean = False
                Dim index As Integer = 0
                ' The position is compared against LeftValue of the shared grids, which is valid
                ' because a shared label has the same position on both edges.
                For Each leftCommInt As Integer In leftMoreRight
                    If CDbl(AxesOrder.LeftValue(leftCommInt)) > CDbl(AxesOrder.RightValue(leftcom)) Then
                        If AxesOrder.Bright Then m_rightGridList.Insert(index + index2, grid)
                        index2 += 1
                        bExist = True
                        Exit For
                    End If
                    index += 1
                Next
                If Not bExist Then
                    If AxesOrder.Bright Then m_rightGridList.Add(grid)
                End If
            Catch ex As Exception
                errCount += 1
            End Try
        Next
        ' The count covers all three groups. CreateGrids does not use it.
        Return errCount
    End Function
    ''' <summary>
    ''' Same scheme for the vertical grids of the down and up edges, but the group names are used
    ''' the other way round. leftCommon holds down-only Down indexes, leftLessRight holds up-only Up
    ''' indexes, and leftMoreRight holds shared Down indexes.
    ''' </summary>
    Private Function CreateYGrids2() As Integer
        Dim errCount As Integer = 0
        Dim bLeft As Boolean = False
        Dim axesDown As ArrayList = AxesOrder.Down
        Dim axesUp As ArrayList = AxesOrder.Up
        ' Uses the same length-then-StrComp label order as the horizontal case, and swaps so the
        ' outer loop walks the list whose last label is larger.
        If (CStr(AxesOrder.Down(AxesOrder.Down.Count - 1)).Count < CStr(AxesOrder.Up(AxesOrder.Up.Count - 1)).Count) OrElse
            (CStr(AxesOrder.Down(AxesOrder.Down.Count - 1)).Count = CStr(AxesOrder.Up(AxesOrder.Up.Count - 1)).Count AndAlso
            StrComp(AxesOrder.Down(AxesOrder.Down.Count - 1), AxesOrder.Up(AxesOrder.Up.Count - 1)) = -1) Then
            bLeft = True
            axesDown = AxesOrder.Up
            axesUp = AxesOrder.Down
        End If
        Dim CountMin As Integer = Math.Min(axesDown.Count, axesUp.Count)

        Dim leftCommon As New List(Of Integer)
        Dim leftLessRight As New List(Of Integer)
        Dim leftMoreRight As New List(Of Integer)
        For index As Integer = 0 To axesDown.Count - 1
            Dim bFind As Boolean = False
            If axesUp.Count > 1 Then
                ' Here the consumed up labels are the up-only ones (leftLessRight) plus the
                ' matched ones, so the start offset uses leftLessRight rather than leftCommon.
                For rightIndex As Integer = leftLessRight.Count + leftMoreRight.Count To axesUp.Count - 1
                    If CStr(axesDown(index)) = CStr(axesUp(rightIndex)) Then
                        If bLeft Then
                            leftMoreRight.Add(rightIndex)
                        Else
                            leftMoreRight.Add(index)
                        End If
                        bFind = True
                        Exit For
                    Else
                        If CStr(axesDown(index)).Count < CStr(axesUp(rightIndex)).Count OrElse
                        (CStr(axesDown(index)).Count = CStr(axesUp(rightIndex)).Count AndAlso StrComp(axesDown(index), axesUp(rightIndex)) = -1) Then
                            ' The outer down label sorts first, so it is down-only. This is the
                            ' mirror of leftLessRight in CreateXGrids2.
                            leftCommon.Add(index)
                            bFind = True
                            Exit For
                        Else
                            If CStr(axesDown(index)).Count > CStr(axesUp(rightIndex)).Count OrElse
                        (CStr(axesDown(index)).Count = CStr(axesUp(rightIndex)).Count AndAlso StrComp(axesDown(index), axesUp(rightIndex)) = 1) Then
                                ' The up label sorts first and has no partner, so it is recorded
                                ' as up-only and the scan continues.
                                leftLessRight.Add(rightIndex)
                            End If
                        End If
                    End If
                Next
            End If
            If Not bFind Then leftCommon.Add(index)
        Next
        ' Example: Down = 1,2,4 and Up = 1,3,4. The scan gives shared {0,2} (1 and 4), down-only
        ' {1} (2) and up-only {1} (3 in Up). With bLeft set, the one-sided groups are exchanged
        ' back to these meanings.
        If bLeft = True Then
            Dim tempList As List(Of Integer) = leftCommon
            leftCommon = leftLessRight
            leftLessRight = tempList
        End If
        For Each leftcom As Integer In leftMoreRight
            Try
                ' A vertical line at x = value, from 12 units below the origin to 12 units above
                ' the vertical span.
                Dim linestart1 As New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.DownValue(leftcom)), m_yOrigin - 12, 0)
                Dim lineend1 As New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.DownValue(leftcom)), m_yOrigin + m_yMaxLength + 12, 0)
                Dim line1 As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                Dim grid As Autodesk.Revit.DB.Grid = NewGrid(line1, Me.m_GridType_s)
                If AxesOrder.IsZX Then
                    ReName(grid, AxesOrder.Down(leftcom), Nothing)       '对轴号重命名
                Else
                    ReName(grid, AxesOrder.FxDown(leftcom), Nothing)
                End If
                ' For a skewed layout each vertical grid is turned about its own base point by
                ' ZHAngle − π/2. At ZHAngle = π/3 that is −π/6, a 30° clockwise turn, which keeps
                ' the grid parallel to the slanted left edge.
                If MeMath.double_equals(AxesOrder.ZHAngle, Math.PI / 2) = False Then
                    linestart1 = New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.DownValue(leftcom)), m_yOrigin, 0)
                    lineend1 = New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.DownValue(leftcom)), m_yOrigin, 10)
                    Dim rline As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)    '创建通过原点的垂直线
                    Autodesk.Revit.DB.ElementTransformUtils.RotateElement(Me.m_revitDoc, grid.Id, rline, AxesOrder.ZHAngle - (Math.PI / 2))
                End If
                Autodesk.Revit.DB.ElementTransformUtils.MoveElement(Me.m_revitDoc, grid.Id, New Autodesk.Revit.DB.XYZ(-AxesOrder.InsertX, -AxesOrder.InsertY, 0))
                linestart1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 0)
                lineend1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 10)
                Dim sline As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                Autodesk.Revit.DB.ElementTransformUtils.RotateElement(Me.m_revitDoc, grid.Id, sline, AxesOrder.RotateAngle)
                ' A shared vertical grid goes into both the down and up lists when the matching
                ' flags are set.
                If AxesOrder.Bdown Then m_downGridList.Add(grid)
                If AxesOrder.Bup Then m_upGridList.Add(grid)
            Catch ex As Exception
                errCount += 1
            End Try
        Next
        Dim index2 As Integer = 0
        ' Down-only grids use m_GridType_d and keep the bottom-to-top direction of the shared
        ' grids.
        For Each leftcom As Integer In leftCommon
            Try
                Dim linestart1 As New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.DownValue(leftcom)), m_yOrigin - 12, 0)
                Dim lineend1 As New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.DownValue(leftcom)), m_yOrigin + m_yMaxLength + 12, 0)
                Dim line1 As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                Dim grid As Autodesk.Revit.DB.Grid = NewGrid(line1, m_GridType_d)
                If AxesOrder.IsZX Then
                    ReName(grid, AxesOrder.Down(leftcom), Nothing)
                Else
                    ReName(grid, AxesOrder.FxDown(leftcom), Nothing)
                End If
                If MeMath.double_equals(AxesOrder.ZHAngle, Math.PI / 2) = False Then
                    linestart1 = New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.DownValue(leftcom)), m_yOrigin, 0)
                    lineend1 = New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.DownValue(leftcom)), m_yOrigin, 10)
                    Dim rline As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                    Autodesk.Revit.DB.ElementTransformUtils.RotateElement(Me.m_revitDoc, grid.Id, rline, AxesOrder.ZHAngle - (Math.PI / 2))
                End If
                Autodesk.Revit.DB.ElementTransformUtils.MoveElement(Me.m_revitDoc, grid.Id, New Autodesk.Revit.DB.XYZ(-AxesOrder.InsertX, -AxesOrder.InsertY, 0)) '移动坐标系到零点
                linestart1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 0)
                lineend1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 10)
                Dim line2 As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                Autodesk.Revit.DB.ElementTransformUtils.RotateElement(Me.m_revitDoc, grid.Id, line2, AxesOrder.RotateAngle)

                Dim bExist As Boolean = False
                Dim index As Integer = 0
                For Each leftCommInt As Integer In leftMoreRight
                    ' Inserted before the first shared grid further along. Slot = shared grids
                    ' passed + down-only grids already inserted, as in the horizontal case.
                    If CDbl(AxesOrder.DownValue(leftCommInt)) > CDbl(AxesOrder.DownValue(leftcom)) Then
                        If AxesOrder.Bdown Then m_downGridList.Insert(index + index2, grid)
                        index2 += 1
                        bExist = True
                        Exit For
                    End If
                    index += 1
                Next
                If Not bExist Then
                    If AxesOrder.Bdown Then m_downGridList.Add(grid)
                End If
            Catch ex As Exception
                errCount += 1
            End Try
        Next
        index2 = 0
        ' Up-only grids take their position and label from UpValue and Up/FxUp.
        For Each leftcom As Integer In leftLessRight
            Try
                ' The line runs from top to bottom, so GetEndPoint(0) lies on the up edge, where
                ' the up-side dimensions are drawn.
                Dim linestart1 As New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.UpValue(leftcom)), m_yOrigin + m_yMaxLength + 12, 0)
                Dim lineend1 As New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.UpValue(leftcom)), m_yOrigin - 12, 0)
                Dim line1 As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                Dim grid As Autodesk.Revit.DB.Grid = NewGrid(line1, m_GridType_d)
                If AxesOrder.IsZX Then
                    ReName(grid, AxesOrder.Up(leftcom), Nothing)
                Else
                    ReName(grid, AxesOrder.FxUp(leftcom), Nothing)
                End If
                If MeMath.double_equals(AxesOrder.ZHAngle, Math.PI / 2) = False Then
                    linestart1 = New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.UpValue(leftcom)), m_yOrigin, 0)
                    lineend1 = New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.UpValue(leftcom)), m_yOrigin, 10)
                    Dim rline As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                    Autodesk.Revit.DB.ElementTransformUtils.RotateElement(Me.m_revitDoc, grid.Id, rline, AxesOrder.ZHAngle - (Math.PI / 2))
                End If
                Autodesk.Revit.DB.ElementTransformUtils.MoveElement(Me.m_revitDoc, grid.Id, New Autodesk.Revit.DB.XYZ(-AxesOrder.InsertX, -AxesOrder.InsertY, 0))
                linestart1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 0)
                lineend1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 10)
                Dim line2 As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                Autodesk.Revit.DB.ElementTransformUtils.RotateElement(Me.m_revitDoc, grid.Id, line2, AxesOrder.RotateAngle)
                '比左侧大的轴线中 有只与右侧相同值的轴线
                Dim bExist As Boolean = False
                Dim index As Integer = 0
                For Each leftCommInt As Integer In leftMoreRight
                    ' Shared positions are read from DownValue, which equals the up position for a
                    ' shared label.
                    If CDbl(AxesOrder.DownValue(leftCommInt)) > CDbl(AxesOrder.UpValue(leftcom)) Then
                        If AxesOrder.Bup Then m_upGridList.Insert(index + index2, grid)
                        index2 += 1
                        bExist = True
                        Exit For
                    End If
                    index += 1
                Next
                If Not bExist Then
                    If AxesOrder.Bup Then m_upGridList.Add(grid)
                End If
            Catch ex As Exception
                errCount += 1
            End Try
        Next
        Return errCount
    End Function
    ''' <summary>
    ''' A simpler index-based variant of CreateXGrids2. It makes one grid per left value, then for
    ''' each right index either reuses the left grid at the same index (when the value strings
    ''' match) or creates a separate grid.
    ''' </summary>
    Private Function CreateXGrids() As Integer
        Dim errCount As Integer = 0
        For index As Integer = 0 To AxesOrder.LeftValue.Count - 1
            Try
                Dim cos As Double = Math.Cos((Math.PI / 2) - AxesOrder.ZHAngle)
                Dim linestart1 As New Autodesk.Revit.DB.XYZ(m_xOrigin - 12, m_yOrigin + CDbl(AxesOrder.LeftValue(index)) * cos, 0)
                Dim lineend1 As New Autodesk.Revit.DB.XYZ(m_xOrigin + m_xMaxLength + 12, m_yOrigin + CDbl(AxesOrder.LeftValue(index)) * cos, 0)
                Dim line1 As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                Dim grid As Autodesk.Revit.DB.Grid = NewGrid(line1)
                ReName(grid, AxesOrder.AxesLeft(index), Nothing)
                If MeMath.double_equals(AxesOrder.ZHAngle, Math.PI / 2) = False Then
                    Dim distance As Double = Math.Sin((Math.PI / 2) - AxesOrder.ZHAngle) * CDbl(AxesOrder.LeftValue(index))
                    Dim ve As New Autodesk.Revit.DB.XYZ(distance, 0, 0)
                    Autodesk.Revit.DB.ElementTransformUtils.MoveElement(Me.m_revitDoc, grid.Id, ve)
                End If
                Autodesk.Revit.DB.ElementTransformUtils.MoveElement(Me.m_revitDoc, grid.Id, New Autodesk.Revit.DB.XYZ(-AxesOrder.InsertX, -AxesOrder.InsertY, 0))
                linestart1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 0)
                lineend1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 10)
                Dim rline As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)    '创建通过原点的垂直线
                Autodesk.Revit.DB.ElementTransformUtils.RotateElement(Me.m_revitDoc, grid.Id, rline, AxesOrder.RotateAngle)
                m_leftGridList.Add(grid)
            Catch ex As Exception
                errCount += 1
            End Try
        Next
        For index As Integer = 0 To AxesOrder.RightValue.Count - 1
            ' Reuse depends only on the two values matching at the same index. A grid inserted or
            ' missing on one edge shifts every later pairing.
            If AxesOrder.RightValue.Count > index AndAlso AxesOrder.LeftValue.Count > index AndAlso
                CStr(AxesOrder.RightValue(index)) = CStr(AxesOrder.LeftValue(index)) Then
                m_rightGridList.Add(m_leftGridList(index))
            Else
                Try
                    Dim cos As Double = Math.Cos((Math.PI / 2) - AxesOrder.ZHAngle)
                    Dim linestart1 As New Autodesk.Revit.DB.XYZ(m_xOrigin - 12, (m_yOrigin + CDbl(AxesOrder.RightValue(index))) * cos, 0)
                    Dim lineend1 As New Autodesk.Revit.DB.XYZ(m_xOrigin + m_xMaxLength + 12, (m_yOrigin + CDbl(AxesOrder.RightValue(index))) * cos, 0)
                    Dim line1 As Autodesk.Revit.DB.Line = NewLine(lineend1, linestart1)
                    Dim grid As Autodesk.Revit.DB.Grid = NewGrid(line1)
                    ReName(grid, AxesOrder.AxesRight(index), Nothing)
                    If MeMath.double_equals(AxesOrder.ZHAngle, Math.PI / 2) = False Then
                        Dim distance As Double = Math.Sin((Math.PI / 2) - AxesOrder.ZHAngle) * CDbl(AxesOrder.RightValue(index))
                        Dim ve As New Autodesk.Revit.DB.XYZ(distance, 0, 0)
                        Autodesk.Revit.DB.ElementTransformUtils.MoveElement(Me.m_revitDoc, grid.Id, ve)
                    End If
                    Autodesk.Revit.DB.ElementTransformUtils.MoveElement(Me.m_revitDoc, grid.Id, New Autodesk.Revit.DB.XYZ(-AxesOrder.InsertX, -AxesOrder.InsertY, 0))
                    linestart1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 0)
                    lineend1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 10)
                    Dim rline As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)    '创建通过原点的垂直线
                    Autodesk.Revit.DB.ElementTransformUtils.RotateElement(Me.m_revitDoc, grid.Id, rline, AxesOrder.RotateAngle)   '将轴网旋转至最终角度
                    m_rightGridList.Add(grid)
                Catch ex As Exception
                    errCount += 1
                End Try
            End If
        Next
        Return errCount
    End Function
    ''' <summary>
    ''' Index-based counterpart for the vertical grids. Each down value gets a grid, and an up entry
    ''' reuses the grid at the same index when the Down and Up labels match there.
    ''' </summary>
    Private Function CreateYGrids() As Integer
        Dim errCount As Integer = 0
        For index As Integer = 0 To AxesOrder.DownValue.Count - 1
            Try
                Dim linestart1 As New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.DownValue(index)), m_yOrigin - 12, 0)
                Dim lineend1 As New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.DownValue(index)), m_yOrigin + m_yMaxLength + 12, 0)
                Dim line1 As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                Dim grid As Autodesk.Revit.DB.Grid = NewGrid(line1)
                ReName(grid, AxesOrder.Down(index), Nothing)
                If MeMath.double_equals(AxesOrder.ZHAngle, Math.PI / 2) = False Then
                    linestart1 = New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.DownValue(index)), m_yOrigin, 0)
                    lineend1 = New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.DownValue(index)), m_yOrigin, 10)
                    Dim rline As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                    Autodesk.Revit.DB.ElementTransformUtils.RotateElement(Me.m_revitDoc, grid.Id, rline, AxesOrder.ZHAngle - (Math.PI / 2))
                End If
                Autodesk.Revit.DB.ElementTransformUtils.MoveElement(Me.m_revitDoc, grid.Id, New Autodesk.Revit.DB.XYZ(-AxesOrder.InsertX, -AxesOrder.InsertY, 0)) '移动坐标系到零点
                linestart1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 0)
                lineend1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 10)
                Dim line2 As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                Autodesk.Revit.DB.ElementTransformUtils.RotateElement(Me.m_revitDoc, grid.Id, line2, AxesOrder.RotateAngle)
                m_upGridList.Add(grid)          '加入上轴网集合
            Catch ex As Exception
                errCount += 1
            End Try
        Next
        For index As Integer = 0 To AxesOrder.UpValue.Count - 1
            ' Matching is by label at equal index, so the edges must list their common labels in
            ' the same slots.
            If AxesOrder.Down.Count > index AndAlso AxesOrder.Up.Count > index AndAlso CStr(AxesOrder.Down(index)) = CStr(AxesOrder.Up(index)) Then
                m_downGridList.Add(m_upGridList(index))
            Else
                Try
                    Dim linestart1 As New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.UpValue(index)), m_yOrigin - 12, 0)
                    Dim lineend1 As New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.UpValue(index)), m_yOrigin + m_yMaxLength + 12, 0)
                    Dim line1 As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                    Dim grid As Autodesk.Revit.DB.Grid = NewGrid(line1)
                    ReName(grid, AxesOrder.Up(index), Nothing)
                    If MeMath.double_equals(AxesOrder.ZHAngle, Math.PI / 2) = False Then
                        linestart1 = New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.UpValue(index)), m_yOrigin, 0)
                        lineend1 = New Autodesk.Revit.DB.XYZ(m_xOrigin + CDbl(AxesOrder.UpValue(index)), m_yOrigin, 10)
                        Dim rline As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                        Autodesk.Revit.DB.ElementTransformUtils.RotateElement(Me.m_revitDoc, grid.Id, rline, AxesOrder.ZHAngle - (Math.PI / 2))
                    End If
                    Autodesk.Revit.DB.ElementTransformUtils.MoveElement(Me.m_revitDoc, grid.Id, New Autodesk.Revit.DB.XYZ(-AxesOrder.InsertX, -AxesOrder.InsertY, 0))
                    linestart1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 0)
                    lineend1 = New Autodesk.Revit.DB.XYZ(m_xOrigin, m_yOrigin, 10)
                    Dim line2 As Autodesk.Revit.DB.Line = NewLine(linestart1, lineend1)
                    Autodesk.Revit.DB.ElementTransformUtils.RotateElement(Me.m_revitDoc, grid.Id, line2, AxesOrder.RotateAngle)
                    m_downGridList.Add(grid)
                Catch ex As Exception
                    errCount += 1
                End Try
            End If
        Next
        Return errCount
    End Function
    ''' <summary>
    ''' Dimensions the horizontal grids (left, then right) and the vertical grids (down, then up),
    ''' each in its own transaction. It relies on the lists filled by CreateGrids.
    ''' </summary>
    Public Sub CreateGridsDimension()
        CreateGridsDimension(m_leftGridList, m_rightGridList)
        CreateGridsDimension(m_downGridList, m_upGridList)
    End Sub
    ''' <summary>
    ''' Draws nothing unless ZHAngle equals π/2, so skewed layouts get grids but no dimensions.
    ''' </summary>
    Private Sub CreateGridsDimension(ByVal GridList1 As List(Of Autodesk.Revit.DB.Grid), ByVal GridList2 As List(Of Autodesk.Revit.DB.Grid))
        If MeMath.double_equals(AxesOrder.ZHAngle, Math.PI / 2) = False Then Return
        '开始绘制尺寸线
        Dim dimLine As Autodesk.Revit.DB.Line = Nothing
        Dim refarray As New Autodesk.Revit.DB.ReferenceArray
        Dim [dim] As Autodesk.Revit.DB.Dimension
        ' All dimensions for this pair of lists are committed together. Under Revit's rules, no
        ' other transaction may be open on the document when this one starts.
        Dim tranCreat As New Autodesk.Revit.DB.Transaction(Me.m_revitDoc, "CreateDimension")
        tranCreat.Start()
        ' Two or more grids give one dimension per adjacent pair. An empty or single-grid list is
        ' skipped.
        If GridList1.Count > 1 Then
            Dim gridline1 As Autodesk.Revit.DB.Line = GridList1(0).Curve
            ' The first grid's direction is used for every grid. This is valid here because the
            ' early return ensures an orthogonal layout, where the grids of a list are parallel.
            Dim direction As Autodesk.Revit.DB.XYZ = gridline1.Direction
            For index As Integer = 0 To GridList1.Count - 2
                ' The dimension line joins the two start points, moved 5 units along the grid
                ' direction, so it lies near the edge where the grids begin.
                dimLine = CreateLine(GridList1(index).Curve.GetEndPoint(0) + direction * 5, GridList1(index + 1).Curve.GetEndPoint(0) + direction * 5)
                Dim selector As New Autodesk.Revit.DB.Structure.AnalyticalModelSelector(GridList1(index).Curve)
                selector.CurveSelector = Autodesk.Revit.DB.Structure.AnalyticalCurveSelector.StartPoint
                ' Each dimension references the two grid elements themselves, in list order.
                refarray.Append(New Autodesk.Revit.DB.Reference(GridList1(index)))
                selector = New Autodesk.Revit.DB.Structure.AnalyticalModelSelector(GridList1(index + 1).Curve)
                selector.CurveSelector = Autodesk.Revit.DB.Structure.AnalyticalCurveSelector.EndPoint
                refarray.Append(New Autodesk.Revit.DB.Reference(GridList1(index + 1)))
                Try
                    [dim] = m_revitDoc.Create.NewDimension(m_revitDoc.ActiveView, dimLine, refarray)
                Catch ex As Exception
                    MsgBox("尺寸标注绘制失败！", , "提示：")
                End Try

                ' The array is cleared after each dimension so the next one gets only its own
                ' pair.
                refarray.Clear()
            Next
            ' With three or more grids, an overall dimension from the first to the last grid is
            ' added. With two grids it would repeat the single pair dimension.
            If GridList1.Count > 2 Then
                Dim startPoint1 As Autodesk.Revit.DB.XYZ = GridList1(0).Curve.GetEndPoint(0)
                Dim endPoint1 As Autodesk.Revit.DB.XYZ = GridList1(GridList1.Count - 1).Curve.GetEndPoint(0)
                ' An offset of 2.5 instead of 5 places the overall string in its own row, apart
                ' from the pair dimensions.
                dimLine = CreateLine(startPoint1 + direction * 2.5, endPoint1 + direction * 2.5)
                Dim selector As New Autodesk.Revit.DB.Structure.AnalyticalModelSelector(GridList1(0).Curve)
                selector.CurveSelector = Autodesk.Revit.DB.Structure.AnalyticalCurveSelector.StartPoint
                refarray.Append(New Autodesk.Revit.DB.Reference(GridList1(0)))
                selector = New Autodesk.Revit.DB.Structure.AnalyticalModelSelector(GridList1(GridList1.Count - 1).Curve)
                selector.CurveSelector = Autodesk.Revit.DB.Structure.AnalyticalCurveSelector.EndPoint
                refarray.Append(New Autodesk.Revit.DB.Reference(GridList1(GridList1.Count - 1)))
                Try
                    [dim] = m_revitDoc.Create.NewDimension(m_revitDoc.ActiveView, dimLine, refarray)
                Catch ex As Exception
                    MsgBox("尺寸标注绘制失败！", , "提示：")
                End Try

                refarray.Clear()
            End If
        End If
        ' The right or up list mixes grids of both directions. Shared grids start on the left or
        ' bottom edge, while one-sided ones start on the right or top.
        If GridList2.Count >= 2 Then
            Dim gridline2 As Autodesk.Revit.DB.Line = GridList2(0).Curve
            Dim direction As Autodesk.Revit.DB.XYZ = gridline2.Direction
            ' When the first grid is shared, its direction points away from the right or top edge,
            ' so it is negated to give the offset the same sense as for the reversed one-sided
            ' grids.
            Dim TypeNameFirst As Autodesk.Revit.DB.GridType = m_revitDoc.GetElement(GridList2(0).GetTypeId())
            If TypeNameFirst.Name = "CXGridType_s" Then
                direction = -direction
            End If

            For index As Integer = 0 To GridList2.Count - 2
                Dim GridType1 As Autodesk.Revit.DB.GridType = m_revitDoc.GetElement(GridList2(index).GetTypeId())
                Dim GridType2 As Autodesk.Revit.DB.GridType = m_revitDoc.GetElement(GridList2(index + 1).GetTypeId())
                Dim Curve1 As Autodesk.Revit.DB.Curve = GridList2(index).Curve
                Dim Curve2 As Autodesk.Revit.DB.Curve = GridList2(index + 1).Curve
                ' A grid whose type is named CXGridType_s has its curve reversed, so
                ' GetEndPoint(0) of every grid in this list lies on the same edge.
                If GridType1.Name = "CXGridType_s" Then
                    Curve1 = ComponentFunctionLib.GeometryMath.ReverseCurve(Curve1)
                End If
                If GridType2.Name = "CXGridType_s" Then
                    Curve2 = ComponentFunctionLib.GeometryMath.ReverseCurve(Curve2)
                End If
                ' Same 5-unit offset as the first list, taken from the edge-side end points after
                ' any reversal.
                dimLine = CreateLine(Curve1.GetEndPoint(0) + direction * 5, Curve2.GetEndPoint(0) + direction * 5)
                Dim selector As New Autodesk.Revit.DB.Structure.AnalyticalModelSelector(Curve1)
                selector.CurveSelector = Autodesk.Revit.DB.Structure.AnalyticalCurveSelector.StartPoint
                refarray.Append(New Autodesk.Revit.DB.Reference(GridList2(index)))
                selector = New Autodesk.Revit.DB.Structure.AnalyticalModelSelector(Curve2)
                selector.CurveSelector = Autodesk.Revit.DB.Structure.AnalyticalCurveSelector.EndPoint
                refarray.Append(New Autodesk.Revit.DB.Reference(GridList2(index + 1)))
                Try
                    [dim] = m_revitDoc.Create.NewDimension(m_revitDoc.ActiveView, dimLine, refarray)
                Catch ex As Exception
                    MsgBox("尺寸标注绘制失败！", , "提示：")
                End Try

                refarray.Clear()
            Next
            If GridList2.Count > 2 Then
                ' The overall dimension for this list applies the same reversal rule to its first
                ' and last grids before picking their end points.
                Dim GridType1 As Autodesk.Revit.DB.GridType = m_revitDoc.GetElement(GridList2(0).GetTypeId())
                Dim GridType2 As Autodesk.Revit.DB.GridType = m_revitDoc.GetElement(GridList2(GridList2.Count - 1).GetTypeId())
                Dim Curve1 As Autodesk.Revit.DB.Curve = GridList2(0).Curve
                Dim Curve2 As Autodesk.Revit.DB.Curve = GridList2(GridList2.Count - 1).Curve
                If GridType1.Name = "CXGridType_s" Then
                    Curve1 = ComponentFunctionLib.GeometryMath.ReverseCurve(Curve1)
                End If
                If GridType2.Name = "CXGridType_s" Then
                    Curve2 = ComponentFunctionLib.GeometryMath.ReverseCurve(Curve2)
                End If
                Dim startPoint1 As Autodesk.Revit.DB.XYZ = Curve1.GetEndPoint(0)
                Dim endPoint1 As Autodesk.Revit.DB.XYZ = Curve2.GetEndPoint(0)
                dimLine = CreateLine(startPoint1 + direction * 2.5, endPoint1 + direction * 2.5)
                Dim selector As New Autodesk.Revit.DB.Structure.AnalyticalModelSelector(Curve1)
                selector.CurveSelector = Autodesk.Revit.DB.Structure.AnalyticalCurveSelector.StartPoint
                refarray.Append(New Autodesk.Revit.DB.Reference(GridList2(0)))
                selector = New Autodesk.Revit.DB.Structure.AnalyticalModelSelector(Curve2)
                selector.CurveSelector = Autodesk.Revit.DB.Structure.AnalyticalCurveSelector.EndPoint
                refarray.Append(New Autodesk.Revit.DB.Reference(GridList2(GridList2.Count - 1)))
                Try
                    [dim] = m_revitDoc.Create.NewDimension(m_revitDoc.ActiveView, dimLine, refarray)
                Catch ex As Exception
                    MsgBox("尺寸标注绘制失败！", , "提示：")
                End Try

                refarray.Clear()
            End If
        End If

        ' Dimensions that failed were already reported by message box, so the commit keeps
        ' whichever ones succeeded.
        tranCreat.Commit()
    End Sub
End Class
