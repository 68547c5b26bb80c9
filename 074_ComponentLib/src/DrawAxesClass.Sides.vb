Imports CadLib

' Written from their callers (DrawLineAxes and DrawLineAxesSrc above), which the first commit does not hold: the
' four sides of a straight grid. The down side (下开间) and up side (上开间) place the axes that run along Angle
' + Eddy, at their spacings along Eddy; the left (左进深) and right (右进深) sides place the axes that run along
' Eddy, at their spacings along Angle + Eddy. Each axis spans the whole grid (YMax or XMax). As the arc grid does
' (DrawAcrAxes), an axis keeps its bubble on its own fid: the down and left sides label the first end of their axes
' (DrawAxesLabel1: leader from 500 to 2000 off the end, bubble at 2700), the up and right sides the second end
' (DrawAxesLabel2); with the side's label box checked, each span gets a dimension 1000 outside the grid and the
' side its total 1500 outside. An up or right axis that lies on an axis the opposite side already drew is
' labelled on that axis instead of being drawn twice.
Partial Public Class DrawAxesClass

    ''' <summary>Offsets (along the side) of the axes drawn in this grid, with their fids, per axis direction.</summary>
    Private DrawnAcross As New Dictionary(Of Double, Integer)
    Private DrawnAlong As New Dictionary(Of Double, Integer)

    ''' <summary>The side's spacings in order, one per span: each row's spacing repeated its count.</summary>
    Private Shared Function Spans(ByVal grd As DataGridView) As List(Of Double)
        Dim list As New List(Of Double)
        For i As Integer = 0 To grd.RowCount - 2
            For j As Integer = 0 To CInt(grd.Rows(i).Cells(2).Value) - 1
                list.Add(CDbl(grd.Rows(i).Cells(1).Value))
            Next
        Next
        Return list
    End Function

    Private Sub DrawDown(ByVal BegPoint As PointDouble, ByVal Angle As Double, ByVal Eddy As Double)
        DrawnAcross.Clear()
        DrawSide(BegPoint, Eddy, Angle + Eddy, Me.YMax, Af.grdDown, If(Af.RadioZX.Checked, AxesOrder.Down, AxesOrder.FxDown), Af.CheckBoxDown.Checked, False, DrawnAcross)
    End Sub

    Private Sub DrawUp(ByVal BegPoint As PointDouble, ByVal Angle As Double, ByVal Eddy As Double)
        DrawSide(BegPoint, Eddy, Angle + Eddy, Me.YMax, Af.grdUp, If(Af.RadioZX.Checked, AxesOrder.Up, AxesOrder.FxUp), Af.CheckBoxUp.Checked, True, DrawnAcross)
    End Sub

    Private Sub DrawLeft(ByVal BegPoint As PointDouble, ByVal Angle As Double, ByVal Eddy As Double)
        DrawnAlong.Clear()
        DrawSide(BegPoint, Angle + Eddy, Eddy, Me.XMax, Af.grdLeft, If(Af.RadioZX.Checked, AxesOrder.AxesLeft, AxesOrder.FxAxesLeft), Af.CheckboxLeft.Checked, False, DrawnAlong)
    End Sub

    Private Sub DrawRight(ByVal BegPoint As PointDouble, ByVal Angle As Double, ByVal Eddy As Double)
        DrawSide(BegPoint, Angle + Eddy, Eddy, Me.XMax, Af.grdRight, If(Af.RadioZX.Checked, AxesOrder.AxesRight, AxesOrder.FxAxesRight), Af.CheckBoxRight.Checked, True, DrawnAlong)
    End Sub

    ''' <summary>
    ''' One side: the axes at the running sums of its spans along SideAngle (from BegPoint), each running Length
    ''' along AxisAngle; names are taken in order from Names. AtEnd puts the labels and dimensions at the far end.
    ''' </summary>
    Private Sub DrawSide(ByVal BegPoint As PointDouble, ByVal SideAngle As Double, ByVal AxisAngle As Double, ByVal Length As Double,
                         ByVal grd As DataGridView, ByVal Names As ArrayList, ByVal Label As Boolean, ByVal AtEnd As Boolean,
                         ByVal Drawn As Dictionary(Of Double, Integer))
        Dim sp As List(Of Double) = Spans(grd)
        Dim off As Double = 0
        Dim back As Double = If(AtEnd, Length, 0)
        Dim outward As Double = If(AtEnd, AxisAngle, AxisAngle + 180)
        For i As Integer = 0 To sp.Count
            Dim pt1 As PointDouble = Func.ComponentMath.GetExtendPt(BegPoint, SideAngle, off)
            Dim pt2 As PointDouble = Func.ComponentMath.GetExtendPt(pt1, AxisAngle, Length)
            Dim caption As String = If(i < Names.Count, CStr(Names(i)), "")
            Dim fid As Integer
            If Not Drawn.TryGetValue(Math.Round(off, 3), fid) Then
                fid = ProjFid.NextVal
                Dim rec As New GraphyRec With {.fid = fid, .type = Me.AxesType, .caption = caption}
                Me.AxesLine(Me.RealFNO, rec, Me.CadObj, pt1, pt2)
                Drawn(Math.Round(off, 3)) = fid
            End If
            If Label Then
                Dim axisEnd As PointDouble = If(AtEnd, pt2, pt1)
                Dim p500 As PointDouble = Func.ComponentMath.GetExtendPt(axisEnd, outward, 500)
                Dim p2000 As PointDouble = Func.ComponentMath.GetExtendPt(axisEnd, outward, 2000)
                Dim p2700 As PointDouble = Func.ComponentMath.GetExtendPt(axisEnd, outward, 2700)
                If AtEnd Then
                    Me.DrawAxesLabel2(fid, Me.CadObj, p500, p2000, p2700, caption)
                Else
                    Me.DrawAxesLabel1(fid, Me.CadObj, p500, p2000, p2700, caption)
                End If
                If i < sp.Count Then
                    ' the span's dimension, 1000 outside the grid
                    Dim d1 As PointDouble = Func.ComponentMath.GetExtendPt(Func.ComponentMath.GetExtendPt(BegPoint, AxisAngle, back), SideAngle, off)
                    d1 = Func.ComponentMath.GetExtendPt(d1, outward, 1000)
                    Dim d2 As PointDouble = Func.ComponentMath.GetExtendPt(d1, SideAngle, sp(i))
                    Dim dimRec As New GraphyRec With {.fid = ProjFid.NextVal, .type = Me.AxesType, .caption = CStr(sp(i))}
                    Me.AxesLine(Me.RealOFNO, dimRec, Me.CadObj, d1, d2)
                    Me.Font(Me.RealOFFNO, dimRec.fid, Me.AxesType, Me.CadObj, d1, d2, CStr(sp(i)))
                End If
            End If
            If i < sp.Count Then off += sp(i)
        Next
        If Label AndAlso sp.Count > 0 Then
            ' the side's total, 1500 outside the grid
            Dim t1 As PointDouble = Func.ComponentMath.GetExtendPt(Func.ComponentMath.GetExtendPt(BegPoint, AxisAngle, back), outward, 1500)
            Dim t2 As PointDouble = Func.ComponentMath.GetExtendPt(t1, SideAngle, off)
            Dim totalRec As New GraphyRec With {.fid = ProjFid.NextVal, .type = Me.AxesType, .caption = ""}
            Me.AxesLine(Me.RealFNO5, totalRec, Me.CadObj, t1, t2)
            Me.Font(Me.RealOFFNO, totalRec.fid, Me.AxesType, Me.CadObj, t1, t2, CStr(off))
        End If
    End Sub

    Private Sub DrawDownSrc(ByVal BegPoint As PointDouble, ByVal Angle As Double, ByVal Eddy As Double)
        DrawSideSrc(BegPoint, Eddy, Angle + Eddy, Me.YMax, Af.grdDown)
    End Sub

    Private Sub DrawUpSrc(ByVal BegPoint As PointDouble, ByVal Angle As Double, ByVal Eddy As Double)
        DrawSideSrc(BegPoint, Eddy, Angle + Eddy, Me.YMax, Af.grdUp)
    End Sub

    Private Sub DrawLeftSrc(ByVal BegPoint As PointDouble, ByVal Angle As Double, ByVal Eddy As Double)
        DrawSideSrc(BegPoint, Angle + Eddy, Eddy, Me.XMax, Af.grdLeft)
    End Sub

    Private Sub DrawRightSrc(ByVal BegPoint As PointDouble, ByVal Angle As Double, ByVal Eddy As Double)
        DrawSideSrc(BegPoint, Angle + Eddy, Eddy, Me.XMax, Af.grdRight)
    End Sub

    ''' <summary>The preview of one side: its axes on the screen, as the arc preview draws its radials.</summary>
    Private Sub DrawSideSrc(ByVal BegPoint As PointDouble, ByVal SideAngle As Double, ByVal AxisAngle As Double, ByVal Length As Double, ByVal grd As DataGridView)
        Dim sp As List(Of Double) = Spans(grd)
        Dim off As Double = 0
        Dim SrcPs() As PointDouble = Nothing
        For i As Integer = 0 To sp.Count
            Dim pts(1) As PointDouble
            pts(0) = Func.ComponentMath.GetExtendPt(BegPoint, SideAngle, off)
            pts(1) = Func.ComponentMath.GetExtendPt(pts(0), AxisAngle, Length)
            RealToSrc(pts, SrcPs)
            CadObj.g.DrawLine(Pens.White, CSng(SrcPs(0).X), CSng(SrcPs(0).Y), CSng(SrcPs(1).X), CSng(SrcPs(1).Y))
            If i < sp.Count Then off += sp(i)
        Next
    End Sub
End Class
