' Two non-generic comparers sort Collection items. Each item's last element, at 1-based index 11
' or 12, is a GraphicsBlock line, and element 9 is a string. GiderOrderComparison reads the line's
' begin and end points and orders items by the larger X coordinate, in descending order.
' GiderOrderComparison1 reads the same points, turns them into an angle with GetLineAngle, folds
' that angle into the range below 180, and also orders in descending order. Both return 0 when
' either collection is Nothing or empty.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports System.Collections.Generic

Imports CadLib
Imports CadLib.CadPublicClass
Imports CadLib.DrawClass
Imports CadLib.MathClass

''' 串的比较
Public Class GiderOrderComparison
    Implements IComparer
    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim xstr As Collection
        xstr = x
        Dim ystr As Collection
        ystr = y

        ' When either collection is Nothing or empty, this block is skipped and the function
        ' reaches its end, so it returns the Integer default of 0 and the item compares equal.
        If xstr IsNot Nothing AndAlso xstr.Count > 0 AndAlso ystr IsNot Nothing AndAlso ystr.Count > 0 Then
            Dim xLine As GraphicsBlock = Nothing
            Dim yLine As GraphicsBlock = Nothing
            Dim xname As String = String.Empty
            Dim yname As String = String.Empty
            ' Collection indexes start at 1, so the block is the last element of an 11- or
            ' 12-element collection. A block is chosen only when both counts match.
            If xstr.Count = 11 And ystr.Count = 11 Then
                xLine = xstr(11)
                yLine = ystr(11)
            ElseIf xstr.Count = 12 And ystr.Count = 12 Then
                xLine = xstr(12)
                yLine = ystr(12)

            End If
            ''名称
            Dim xnumber As String = xstr(9)
            Dim ynumber As String = ystr(9)
            Dim xmin As New PointDouble
            Dim xmax As New PointDouble
            xLine.GetBegEndPoint(xmin, xmax)

            Dim ymin As New PointDouble
            Dim ymax As New PointDouble
            yLine.GetBegEndPoint(ymin, ymax)


            Dim ValueX As Double
            Dim ValueY As Double

            ' Only the larger X of each block's two points decides the order.
            ValueX = Math.Max(xmin.X, xmax.X)
            ValueY = Math.Max(xmin.Y, xmax.Y)

            Dim ValueX1 As Double
            Dim ValueY1 As Double

            ValueX1 = Math.Max(ymin.X, ymax.X)
            ValueY1 = Math.Max(ymin.Y, ymax.Y)
            ' Example: maxima of 5.0 and 3.0 return -1, which places the first item earlier, so a
            ' sort lists blocks by decreasing X. Only an exact match returns 0.
            If ValueX = ValueX1 Then
                Return 0
            Else
                If ValueX > ValueX1 Then
                    Return -1
                Else
                    Return 1
                End If
            End If
        End If
    End Function
End Class
''' <summary>
''' 开窗标注顺序排列——按照角度
''' </summary>
''' <remarks></remarks>
Public Class GiderOrderComparison1
    Implements IComparer

    ''' <summary>
    ''' Uses the same collection layout as GiderOrderComparison but compares line direction instead
    ''' of position.
    ''' </summary>
    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim xstr As Collection
        xstr = x
        Dim ystr As Collection
        ystr = y
       
        If xstr IsNot Nothing AndAlso xstr.Count > 0 AndAlso ystr IsNot Nothing AndAlso ystr.Count > 0 Then
            Dim xLine As GraphicsBlock = Nothing
            Dim yLine As GraphicsBlock = Nothing
            Dim xname As String = String.Empty
            Dim yname As String = String.Empty
            If xstr.Count = 11 And ystr.Count = 11 Then
                xLine = xstr(11)
                yLine = ystr(11)
            ElseIf xstr.Count = 12 And ystr.Count = 12 Then
                xLine = xstr(12)
                yLine = ystr(12)
            End If
            ''名称
            Dim xnumber As String = xstr(9)
            Dim ynumber As String = ystr(9)
            Dim xminDouble As New PointDouble
            Dim xmaxDouble As New PointDouble
            xLine.GetBegEndPoint(xminDouble, xmaxDouble)

            Dim yminDouble As New PointDouble
            Dim ymaxDouble As New PointDouble
            yLine.GetBegEndPoint(yminDouble, ymaxDouble)

            Dim xangle As Double = GetLineAngle(xminDouble, xmaxDouble)
            Dim yangle As Double = GetLineAngle(yminDouble, ymaxDouble)
            ' Folding sends angles of 360 or more down by 360, then angles of 180 or more down by
            ' 180, so a line and its reverse direction match. For example, 270 becomes 90 and 200
            ' becomes 20.
            If xangle >= 360 Then
                xangle = xangle - 360
            End If
            If xangle >= 180 Then
                xangle = xangle - 180
            End If
            If yangle >= 360 Then
                yangle = yangle - 360
            End If
            If yangle >= 180 Then
                yangle = yangle - 180
            End If
           
            ' The larger folded angle returns -1, so a sort lists items from largest angle to
            ' smallest, such as 120 before 30. The angles must match exactly to count as equal.
            If xangle = yangle Then
                Return 0
            Else
                If xangle < yangle Then
                    Return 1
                Else
                    Return -1
                End If
            End If
        End If
    End Function
End Class
